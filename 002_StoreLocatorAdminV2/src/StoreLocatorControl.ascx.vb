Imports System.Web.UI.WebControls

Public Class StoreLocatorControl
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Shared helper instance used for the configuration, category and ZIP lookups and for every
    ''' DBNull conversion in this control; Page_Unload releases it at the end of each request.
    ''' </summary>
    Dim GarreNex As New Wellatro.GarreNex
    ''' <summary>
    ''' Holds the single configuration row that BindSetting loads during Init. Nearly every other
    ''' method reads Tables(0).Rows(0) from it, so they depend on BindSetting having run and found a
    ''' row. Until then it is an empty DataSet, and Page_Load tests that through Tables.Count.
    ''' </summary>
    Private dsConfiguration As New Data.DataSet
    ''' <summary>
    ''' Set when the registration check fails. Because it is Shared it belongs to the whole
    ''' application domain, so once True it stays True for every later request until the application
    ''' restarts. CheckWebConfig reads it to decide whether to write the incomplete ZIP database
    ''' note.
    ''' </summary>
    Private Shared Evaluation As Boolean = False
    ''' <summary>
    ''' Per-request counter that numbers each "Note n:" message written to the response, so notes
    ''' raised by different methods appear as 1, 2, 3 in the order they occur.
    ''' </summary>
    Dim intCount As Integer = 0

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs on every request, first load and postback alike, before Load. The order matters: the
    ''' registration check sets Evaluation before BindSetting calls CheckWebConfig, which reads it,
    ''' and BindSetting must fill dsConfiguration before BindCategories reads its ENABLECATEGORIES
    ''' column.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

        ' When the shared registration check fails, a numbered note is written straight into the
        ' response stream, ahead of the control's own markup.
        If Wellatro.GarreNex.CheckRegistrationKey = False Then
            intCount += 1
            Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": The EvtaDor Store Locator .NET component is unregistered. Please register the component now to remove this message. <a href=""http://www.locatorvendor.example/storelocatordotnet.htm"" target=""_blank"">Purchase Now.</a></span></center><br>")
            Evaluation = True
        End If

        ' Categories are bound here in Init rather than in Load, so the checkbox lists are rebuilt
        ' on every request, postbacks included, before posted selections are read.
        BindSetting()

        BindCategories()

    End Sub

#End Region

    ''' <summary>
    ''' The setup below runs only on the first request; on postbacks the click and changed handlers
    ''' run the searches instead.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ''Put user code to initialize the page here
        If Me.Page.IsPostBack = False Then
            ' The banner literals are filled only when the Demo or Live application flag is True;
            ' otherwise they are set to empty text.
            If Application("Demo") = True Or Application("Live") = True Then
                litBanner1.Text = "<a href=""http://www.locatorvendor.example"" target=""_blank""><img border=""0"" src=""http://www.locatorvendor.example/images/StoreLocatorBan.gif"" /></a>"
                litBanner2.Text = "<a href=""http://www.locatorvendor.example"" target=""_blank""><img border=""0"" src=""http://www.locatorvendor.example/images/StoreLocatorBan.gif"" /></a>"
            Else
                litBanner1.Text = ""
                litBanner2.Text = ""
            End If

            ' The powered-by links are shown only in Live mode, and the application entry is
            ' tested for Nothing before it is compared.
            If Application("Live") IsNot Nothing AndAlso Application("Live") = True Then
                lblEvtaDor.Text = "<br><a href=""http://www.locatorvendor.example/storelocatorlive.htm"" target=""_blank"">Powered By EvtaDor Store Locator Live</a>"
                lblEvtaDor1.Text = "<br><a href=""http://www.locatorvendor.example/storelocatorlive.htm"" target=""_blank"">Powered By EvtaDor Store Locator Live</a>"
            End If

            ' If BindSetting failed before any table was loaded, the list and sort binding below
            ' would fail on Tables(0). The first load therefore stops here and shows only the
            ' notes written during Init.
            If dsConfiguration.Tables.Count = 0 Then
                Exit Sub
            End If

            ' Order matters: BindMiles and BindRecords must fill ddlMiles, ddlRecords and
            ' ddlRecords1 before BindQueryString, which selects items by index and clamps against
            ' Items.Count. BindSort must fill ddlSort before any search, because XMLReader sorts
            ' by ddlSort.SelectedValue.
            BindMiles()

            BindRecords()

            BindSort()

            BindQueryString()
        End If
    End Sub
    ''' <summary>
    ''' Lets another page link or post straight into a search. Each parameter is read from the query
    ''' string first and from the posted form only when it is absent from the query string, so a
    ''' query zip wins over a form zip.
    ''' </summary>
    Private Sub BindQueryString()
        'Bind data from the querystring
        Dim strCity As String = "", strState As String = "", strZIPCode As String = ""
        ' -2 marks a range or record parameter as absent, which leaves the defaults from BindMiles
        ' and BindRecords untouched; -1 means the option was explicitly turned off. intUID starts
        ' at 0, which the search test below treats as missing.
        Dim intRange As Integer = -2, intMaxRecord As Integer = -2, intUID As Integer
        Try
            'Get zip code
            If Request.QueryString("zip") IsNot Nothing Then
                strZIPCode = CStr(Request.QueryString("zip"))
            ElseIf Request.Form("zip") IsNot Nothing Then
                strZIPCode = CStr(Request.Form("zip"))
            End If

            'Get city
            If Request.QueryString("city") IsNot Nothing Then
                strCity = CStr(Request.QueryString("city"))
            ElseIf Request.Form("city") IsNot Nothing Then
                strCity = CStr(Request.Form("city"))
            End If

            'Get state
            If Request.QueryString("state") IsNot Nothing Then
                strState = CStr(Request.QueryString("state"))
            ElseIf Request.Form("state") IsNot Nothing Then
                strState = CStr(Request.Form("state"))
            End If

            'Get distance range
            If Request.QueryString("range") IsNot Nothing Then
                ' CInt rejects non-numeric text such as range=abc. That jumps to the catch and
                ' writes a note instead of searching.
                intRange = CInt(Request.QueryString("range"))
            ElseIf Request.Form("range") IsNot Nothing Then
                intRange = CInt(Request.Form("range"))
            End If

            'Get record range
            If Request.QueryString("record") IsNot Nothing Then
                intMaxRecord = CInt(Request.QueryString("record"))
            ElseIf Request.Form("record") IsNot Nothing Then
                intMaxRecord = CInt(Request.Form("record"))
            End If

            'Get user id
            If Request.QueryString("uid") IsNot Nothing Then
                intUID = CInt(Request.QueryString("uid"))
            ElseIf Request.Form("uid") IsNot Nothing Then
                intUID = CInt(Request.Form("uid"))
            End If

            ' The text boxes are filled even when no search runs, so a link can prefill the form.
            txtZIPCode.Text = strZIPCode
            txtCity.Text = strCity
            txtState.Text = strState

            ' range is an index into ddlMiles, not a distance. With the default list
            ' 5,10,25,50,100,250, range=2 selects 25, while range=9 is past the last index 5 and
            ' is clamped to 250. Either way the radius checkbox is ticked; range=-1 unticks it.
            If intRange <> -2 Then
                If intRange <> -1 Then
                    If intRange > ddlMiles.Items.Count - 1 Then
                        ddlMiles.SelectedIndex = ddlMiles.Items.Count - 1
                    Else
                        ddlMiles.SelectedIndex = intRange
                    End If
                    chkMiles.Checked = True
                Else
                    chkMiles.Checked = False
                End If
            End If

            ' The same index-and-clamp rule as range, applied to both record lists so the basic
            ' and advanced panels stay in step.
            If intMaxRecord <> -2 Then
                If intMaxRecord <> -1 Then
                    If intMaxRecord > ddlRecords.Items.Count - 1 Then
                        ddlRecords.SelectedIndex = ddlRecords.Items.Count - 1
                        ddlRecords1.SelectedIndex = ddlRecords1.Items.Count - 1
                    Else
                        ddlRecords.SelectedIndex = intMaxRecord
                        ddlRecords1.SelectedIndex = intMaxRecord
                    End If
                    chkRecords.Checked = True
                    chkRecords1.Checked = True
                Else
                    chkRecords.Checked = False
                    chkRecords1.Checked = False
                End If
            End If

            ' VB compares the Integer with Nothing as 0, so a search runs only when uid is present
            ' and non-zero. A ZIP code wins over city and state when both are given. The matching
            ' panel is made visible first because Item_Bound and the paging handler read panel
            ' visibility.
            If strZIPCode <> "" And intUID <> Nothing Then
                pnlBasic.Visible = True
                pnlAdvance.Visible = False
                BindStoreLocator()
            ElseIf (strCity <> "" Or strState <> "") And intUID <> Nothing Then
                pnlBasic.Visible = False
                pnlAdvance.Visible = True
                BindStoreLocatorAdvance()
            End If
        Catch ex As Exception
            intCount += 1
            ' The message is HTML-encoded before it is written, since conversion errors can
            ' contain the submitted text.
            Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": BindQueryString-" & System.Web.HttpUtility.HtmlEncode(ex.Message) & "</font></center><br>")
        Finally
            strZIPCode = Nothing
            intRange = Nothing
            intMaxRecord = Nothing
            intUID = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills the sort list. Each item's Text is what the user sees, and its Value is the result
    ''' column that XMLReader sorts on after PREFERRED.
    ''' </summary>
    Private Sub BindSort()
        Try
            ' A configuration with 39 or fewer columns is treated as having no CUSTOM* label
            ' columns, so built-in English labels are used instead.
            If dsConfiguration.Tables(0).Columns.Count <= 39 Then
                ddlSort.Items.Add("Distance")
                ddlSort.Items.Add("Name")
                ddlSort.Items.Add("Address")
                ' Address is the only built-in item whose Value differs from its text, so the sort
                ' expression becomes "PREFERRED DESC, ADDRESS1".
                ddlSort.Items.FindByText("Address").Value = "Address1"
                ddlSort.Items.Add("City")
                ddlSort.Items.Add("State")
                ddlSort.Items.Add("Country")
            Else
                ' Each custom label becomes the item text, and its Value is then set through
                ' FindByText. FindByText returns the first item with that text, so the labels need
                ' to be distinct: with two equal labels, the second assignment retargets the first
                ' item, and the later item keeps its label as its value.
                ddlSort.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSORTDISTANCE"), True))
                ddlSort.Items.FindByText(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSORTDISTANCE"), True)).Value = "Distance"

                ddlSort.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSORTNAME"), True))
                ddlSort.Items.FindByText(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSORTNAME"), True)).Value = "Name"

                ddlSort.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSORTADDRESS"), True))
                ddlSort.Items.FindByText(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSORTADDRESS"), True)).Value = "Address1"

                ddlSort.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSORTCITY"), True))
                ddlSort.Items.FindByText(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSORTCITY"), True)).Value = "City"

                ddlSort.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSORTSTATE"), True))
                ddlSort.Items.FindByText(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSORTSTATE"), True)).Value = "State"

                ddlSort.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSORTCOUNTRY"), True))
                ddlSort.Items.FindByText(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSORTCOUNTRY"), True)).Value = "Country"
            End If
        Catch ex As Exception
            intCount += 1
            Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": BindSort-" & ex.Message & "</font></center><br>")
        End Try
    End Sub

    ''' <summary>
    ''' Works out which user's configuration to show, loads it into dsConfiguration, and applies the
    ''' page size, logo, header and custom labels. Each failure writes a note and returns early,
    ''' leaving the remaining labels at their markup defaults.
    ''' </summary>
    Private Sub BindSetting()
        Dim configuration As New Wellatro.Lookup.Configuration

        ' Configuration keys are checked before loading so that missing connection settings get
        ' their own note; CheckWebConfig writes those notes itself.
        CheckWebConfig()

        Try
            ' User ID precedence from lowest to highest is default 1, query string uid,
            ' Session("WebUserID"), then Session("UserID"). The last assignment wins, so with
            ' uid=5 and Session("UserID")=9 the configuration for user 9 is loaded.
            configuration.UserID = 1

            'Check if request.querystring("UID")
            If Request.QueryString("uid") IsNot Nothing Then
                configuration.UserID = CInt(Request.QueryString("uid"))
            End If

            'Check if session UID
            If Session("WebUserID") IsNot Nothing Then
                configuration.UserID = CInt(Session("WebUserID"))
            End If

            'Check if session UserID exists
            If Session("UserID") IsNot Nothing Then
                configuration.UserID = CInt(Session("UserID"))
            End If
        Catch ex As Exception
            intCount += 1
            Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": Failed to assign user id." & "</font></center><br>")
            Exit Sub
        End Try

        Try
            ' If the lookup throws, for example on a connection failure, dsConfiguration stays the
            ' empty DataSet, and Page_Load detects that.
            dsConfiguration = GarreNex.getConfiguration(configuration)
        Catch
            intCount += 1
            Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": Failed to get configuration." & "</font></center><br>")
            Exit Sub
        End Try

        ' A returned table with no rows is reported as a missing user configuration, and all later
        ' binding is skipped.
        If dsConfiguration.Tables(0).Rows.Count > 0 Then
            Try
                ' FRONTENDMAXRECORD sets how many rows each grid page shows. The grid rejects a
                ' page size below 1, and that lands in the catch below, which skips the rest of
                ' this block.
                dgStoreLocator.PageSize = CInt(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("FRONTENDMAXRECORD"), False))
                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("LOGOLINK"), True) = "" Then
                    imgLogo.Visible = False
                Else
                    imgLogo.Visible = True
                    imgLogo.Src = "http://" & GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("LOGOLINK"), True)
                End If
                ' The raw MEASUREMENT value is shown first; the custom block below may replace it
                ' with a label.
                lblMeasurement.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MEASUREMENT"), True)

                ' An empty HEADINGTEXT keeps the heading text from the markup.
                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("HEADINGTEXT"), True) <> "" Then
                    lblHeadingText.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("HEADINGTEXT"), True)
                End If
            Catch ex As Exception
                intCount += 1
                Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": Failed to bind header." & "</font></center></br>")
                Exit Sub
            End Try

            Try
                ' Label overrides apply only to configurations with more than 39 columns, the same
                ' threshold that BindSort, BindMiles, BindRecords and Item_Bound use.
                If dsConfiguration.Tables(0).Columns.Count > 39 Then
                    lblZIPCode.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMZIPCODE"), True)
                    chkMiles.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMDISTANCE"), True)
                    chkRecords.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMMAXRECORD"), True)
                    chkRecords1.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMMAXRECORD"), True)
                    ' Both search buttons share the single CUSTOMGO caption, and both record
                    ' checkboxes share CUSTOMMAXRECORD.
                    btnZipCode.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMGO"), True)
                    btnCity.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMGO"), True)
                    lblCity.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMCITY"), True)
                    lblState.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSTATE"), True)

                    ' A colon is appended because the configured sort label is stored without one.
                    lblSort.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSORTBY"), True) & ":"

                    ' MEASUREMENT is compared case-sensitively with "miles", so any other value,
                    ' including "Miles", takes the kilometers label.
                    If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MEASUREMENT"), True) = "miles" Then
                        lblMeasurement.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMMILES"), True)
                    Else
                        lblMeasurement.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMKILOMETERS"), True)
                    End If
                    hplAdvance.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMADVANCESEARCH"), True)
                    hplBasic.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMBASICSEARCH"), True)
                    ' Category labels are set only when the shared StoreCategories flag is on;
                    ' otherwise BindCategories hides the panels anyway.
                    If Wellatro.GarreNex.StoreCategories = True Then
                        lblCategories.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMCATEGORIES"), True)
                        lblCategories1.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMCATEGORIES"), True)
                    End If
                End If
            Catch ex As Exception
                intCount += 1
                Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": Failed to bind keyword." & "</font></center><br>")
                Exit Sub
            End Try
        Else
            intCount += 1
            Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": User configuration not found in database." & "</font></center><br>")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Decides whether category filters appear, and fills both checkbox lists, one per search
    ''' panel, from the same query. Any failure, including a missing configuration row, hides both
    ''' panels without writing a note.
    ''' </summary>
    Private Sub BindCategories()
        'Bind categories
        Dim storeCategory As New Wellatro.Lookup.Store
        Dim dsCategory As Data.DataSet

        Try
            ' Categories need two switches: the shared StoreCategories flag and a non-zero
            ' ENABLECATEGORIES value in the configuration.
            If Wellatro.GarreNex.StoreCategories = False Then
                pnlCategories.Visible = False
                pnlCategories1.Visible = False
                Exit Sub
            Else
                If CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECATEGORIES"), False)) = 0 Then
                    pnlCategories.Visible = False
                    pnlCategories1.Visible = False
                    Exit Sub
                End If
            End If

            ' Categories are read for user 1 unless the application runs in Live mode, where the
            ' uid query value is used instead.
            storeCategory.UserID = 1
            If Application("Live") IsNot Nothing AndAlso Application("Live") = True Then
                storeCategory.UserID = Request.QueryString("uid")
            End If

            dsCategory = GarreNex.getCategories(storeCategory)

            ' An empty category table hides both panels rather than showing empty lists.
            If dsCategory.Tables(0).Rows.Count > 0 Then
                pnlCategories.Visible = True
                ' No DataValueField is set, so each item's value equals its CATEGORIES text; the
                ' search methods quote that value into the category filter.
                chkCategories.DataSource = dsCategory
                chkCategories.DataTextField = "CATEGORIES"
                chkCategories.DataBind()

                pnlCategories1.Visible = True
                chkCategories1.DataSource = dsCategory
                chkCategories1.DataTextField = "CATEGORIES"
                chkCategories1.DataBind()
            Else
                pnlCategories.Visible = False
                pnlCategories1.Visible = False
            End If

        Catch ex As Exception
            pnlCategories.Visible = False
            pnlCategories1.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Fills the radius list and applies the configured default radius mode.
    ''' </summary>
    Private Sub BindMiles()
        ' These are the choices used when the configuration has no CUSTOMDISTANCERANGE column. The
        ' string is split on Chr(44), a comma, and each piece becomes both the text and the value
        ' of an item.
        Dim DistanceRange As String = "5,10,25,50,100,250"
        Dim distanceArr As String()
        Dim i As Integer

        Try
            If dsConfiguration.Tables(0).Columns.Count > 39 Then
                ' When the column is present, its value replaces the defaults entirely; an empty
                ' value leaves ddlMiles with no items.
                DistanceRange = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMDISTANCERANGE"), True)
            End If

            If DistanceRange <> "" Then
                distanceArr = DistanceRange.Split(Chr(44))

                For i = 0 To distanceArr.Length - 1
                    ddlMiles.Items.Add(distanceArr(i))
                Next
            End If

            ' DEFAULTRADIUS picks a mode. 0 shows the list unticked at its first item. -1 hides
            ' the radius controls, so searches send radius 0. -2 hides them but keeps the box
            ' ticked and replaces the list with the single SYSTEMDEFINERADIUS value, which forces
            ' that radius on every search. Any other number is the value to preselect.
            If CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTRADIUS"), False)) = 0 Then
                chkMiles.Checked = False
                lblMeasurement.Visible = True
                ddlMiles.SelectedIndex = 0
            ElseIf CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTRADIUS"), False)) = -1 Then
                chkMiles.Visible = False
                ddlMiles.Visible = False
                chkMiles.Checked = False
                lblMeasurement.Visible = False
            ElseIf CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTRADIUS"), False)) = -2 Then
                chkMiles.Visible = False
                ddlMiles.Visible = False
                chkMiles.Checked = True
                lblMeasurement.Visible = False
                ddlMiles.Items.Clear()
                ddlMiles.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("SYSTEMDEFINERADIUS"), True))
            Else
                chkMiles.Checked = True
                lblMeasurement.Visible = True
                Try
                    ' If the default is not among the items, SelectedValue throws and the first
                    ' item is chosen. With range 5,10,25, a default of 10 selects the second item,
                    ' but 15 falls back to 5.
                    ddlMiles.SelectedValue = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTRADIUS"), False)
                Catch ex As Exception
                    ddlMiles.SelectedIndex = 0
                End Try
            End If

            ' The list stays disabled whenever the checkbox is unticked, the same rule
            ' chkMiles_CheckedChanged applies on postbacks.
            ddlMiles.Enabled = chkMiles.Checked
        Catch ex As Exception
            intCount += 1
            Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": BindMiles-" & ex.Message & "</font></center><br>")
        Finally
            DistanceRange = Nothing
            distanceArr = Nothing
            i = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Follows the BindMiles scheme for result limits, using CUSTOMMAXRECORDRANGE, DEFAULTMAXRECORD
    ''' and SYSTEMDEFINEMAXRECORD. Every step is applied to both the basic and the advanced lists,
    ''' so they hold the same items and selection.
    ''' </summary>
    Private Sub BindRecords()
        Dim RecordRange As String = "5,10,25,50,100,250"
        Dim recordArr As String()
        Dim i As Integer

        Try
            If dsConfiguration.Tables(0).Columns.Count > 39 Then
                RecordRange = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMMAXRECORDRANGE"), True)
            End If

            If RecordRange <> "" Then
                recordArr = RecordRange.Split(Chr(44))

                For i = 0 To recordArr.Length - 1
                    ddlRecords.Items.Add(recordArr(i))
                    ddlRecords1.Items.Add(recordArr(i))
                Next
            End If

            ' 0 shows both lists unticked at the first item; -1 hides them so searches send 0; -2
            ' hides them ticked with only the SYSTEMDEFINEMAXRECORD value; any other number is
            ' preselected.
            If CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTMAXRECORD"), False)) = 0 Then
                chkRecords.Checked = False
                ddlRecords.SelectedIndex = 0
                chkRecords1.Checked = False
                ddlRecords1.SelectedIndex = 0
            ElseIf CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTMAXRECORD"), False)) = -1 Then
                chkRecords.Visible = False
                ddlRecords.Visible = False
                chkRecords.Checked = False
                chkRecords1.Visible = False
                ddlRecords1.Visible = False
                chkRecords1.Checked = False
            ElseIf CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTMAXRECORD"), False)) = -2 Then
                chkRecords.Visible = False
                ddlRecords.Visible = False
                chkRecords.Checked = True
                chkRecords1.Visible = False
                ddlRecords1.Visible = False
                chkRecords1.Checked = True
                ddlRecords.Items.Clear()
                ddlRecords.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("SYSTEMDEFINEMAXRECORD"), True))
                ddlRecords1.Items.Clear()
                ddlRecords1.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("SYSTEMDEFINEMAXRECORD"), True))
            Else
                chkRecords.Checked = True
                chkRecords1.Checked = True
                Try
                    ' If the value is not in the lists, the first item is chosen, and a failure on
                    ' either list resets both to their first item.
                    ddlRecords.SelectedValue = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTMAXRECORD"), False)
                    ddlRecords1.SelectedValue = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTMAXRECORD"), False)
                Catch ex As Exception
                    ddlRecords.SelectedIndex = 0
                    ddlRecords1.SelectedIndex = 0
                End Try
            End If

            ddlRecords.Enabled = chkRecords.Checked
            ddlRecords1.Enabled = chkRecords1.Checked
        Catch ex As Exception
            intCount += 1
            Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": BindRecords-" & ex.Message & "</font></center><br>")
        Finally
            RecordRange = Nothing
            recordArr = Nothing
            i = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Switches to the city/state panel and clears earlier results and the sort controls, so rows
    ''' from one search mode never appear under the other panel.
    ''' </summary>
    Private Sub hplAdvance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hplAdvance.Click
        pnlAdvance.Visible = True
        pnlBasic.Visible = False
        lblMessage.Text = ""
        dgStoreLocator.DataSource = Nothing
        dgStoreLocator.DataBind()
        dgStoreLocator.Visible = False
        lblSort.Visible = False
        ddlSort.Visible = False
    End Sub

    ''' <summary>
    ''' The mirror of hplAdvance_Click: it switches back to the ZIP panel and clears results the
    ''' same way.
    ''' </summary>
    Private Sub hplBasic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hplBasic.Click
        pnlAdvance.Visible = False
        pnlBasic.Visible = True
        lblMessage.Text = ""
        dgStoreLocator.DataSource = Nothing
        dgStoreLocator.DataBind()
        dgStoreLocator.Visible = False
        lblSort.Visible = False
        ddlSort.Visible = False
    End Sub

    ''' <summary>
    ''' Earlier results are cleared before searching, so an empty ZIP code or a failed search does
    ''' not leave old rows on the page.
    ''' </summary>
    Private Sub btnZipCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZipCode.Click
        lblMessage.Text = ""
        dgStoreLocator.DataSource = Nothing
        dgStoreLocator.DataBind()
        dgStoreLocator.Visible = False
        lblSort.Visible = False
        ddlSort.Visible = False
        If txtZIPCode.Text <> "" Then
            BindStoreLocator()
        Else
            ' A non-empty MSGZIPCODEEMPTY replaces the built-in message.
            If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MSGZIPCODEEMPTY"), True) = "" Then
                lblMessage.Text = "Status: ZIP code cannot be empty."
            Else
                lblMessage.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MSGZIPCODEEMPTY"), True)
            End If
        End If

        ' The DataBind inside the search has already created the grid's rows by this point, so the
        ' data source is released after binding.
        dgStoreLocator.DataSource = Nothing
        dgStoreLocator.Dispose()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Runs a radius search around the ZIP code. An unticked checkbox sends 0 for the radius or the
    ''' record limit instead of the list value; in the -2 modes the hidden but ticked checkbox sends
    ''' the single forced value.
    ''' </summary>
    Private Sub BindStoreLocator()
        Dim userID As Integer = 1
        Dim strCategory As String = ""
        Dim intMiles As Integer
        Dim intRecord As Integer
        Dim strXML As String
        Try
            If chkMiles.Checked = False Then
                intMiles = 0
            Else
                intMiles = CInt(ddlMiles.SelectedItem.Value)
            End If

            If chkRecords.Checked = False Then
                intRecord = 0
            Else
                intRecord = CInt(ddlRecords.SelectedItem.Value)
            End If

            ' User precedence here is default 1, then query uid, then Session("WebUserID"). Unlike
            ' BindSetting, Session("UserID") is not consulted.
            If Request.QueryString("uid") IsNot Nothing Then
                userID = CInt(Request.QueryString("uid"))
            End If

            If Session("WebUserID") IsNot Nothing Then
                userID = CInt(Session("WebUserID"))
            End If

            ' Selected categories are read only while the panel is visible, and BindCategories
            ' controls that.
            If pnlCategories.Visible = True Then
                If chkCategories.Items.Count > 0 Then
                    For i As Integer = 0 To chkCategories.Items.Count - 1
                        If chkCategories.Items(i).Selected = True Then
                            ' Each selected value is quoted by QuoteCategory and followed by a
                            ' comma. Selecting Retail and Kid's gives "'Retail','Kid''s'" once the
                            ' trailing comma is cut below; with nothing selected, an empty string
                            ' is passed.
                            strCategory &= QuoteCategory(chkCategories.Items(i).Value) & ","
                        End If
                    Next
                End If
            End If

            If strCategory <> "" Then
                strCategory = strCategory.Substring(0, (strCategory.Length - 1))
            End If

            ' The ZIP code is trimmed before the call, and the returned XML goes to XMLReader,
            ' which binds the grid or shows the empty-result message.
            strXML = StoreLocator.Component.GetStoreLocator(txtZIPCode.Text.Trim, intRecord, intMiles, strCategory, userID)

            XMLReader(strXML)
        Catch ex As Exception
            intCount += 1
            Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": BindStoreLocator-" & System.Web.HttpUtility.HtmlEncode(ex.Message) & "</font></center><br>")
        Finally
            intRecord = Nothing
            intMiles = Nothing
            strXML = Nothing
            userID = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Searches by state and/or city using the advanced panel's record controls and category list;
    ''' this call takes no distance argument, so the radius settings play no part.
    ''' </summary>
    Private Sub BindStoreLocatorAdvance()
        Dim userID As Integer = 1
        Dim strCategory As String = ""
        Dim intRecord As Integer
        Dim strXML As String
        Try
            If chkRecords1.Checked = False Then
                intRecord = 0
            Else
                intRecord = CInt(ddlRecords1.SelectedItem.Value)
            End If

            If Request.QueryString("uid") IsNot Nothing Then
                userID = CInt(Request.QueryString("uid"))
            End If

            If Session("WebUserID") IsNot Nothing Then
                userID = CInt(Session("WebUserID"))
            End If

            ' Only the advanced panel's category list is read, so ticks in the basic panel's list
            ' have no effect here.
            If pnlCategories1.Visible = True Then
                If chkCategories1.Items.Count > 0 Then
                    For i As Integer = 0 To chkCategories1.Items.Count - 1
                        If chkCategories1.Items(i).Selected = True Then
                            strCategory &= QuoteCategory(chkCategories1.Items(i).Value) & ","
                        End If
                    Next
                End If
            End If

            If strCategory <> "" Then
                strCategory = strCategory.Substring(0, (strCategory.Length - 1))
            End If

            ' The state is passed before the city in this call.
            strXML = StoreLocator.Component.GetStoreLocator(txtState.Text.Trim, txtCity.Text.Trim, intRecord, strCategory, userID)

            XMLReader(strXML)
        Catch ex As Exception
            intCount += 1
            Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": BindStoreLocatorAdvanced-" & System.Web.HttpUtility.HtmlEncode(ex.Message) & "</font></center><br>")
        Finally
            intRecord = Nothing
            strXML = Nothing
            userID = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Parses the search result XML into a DataSet, sorts it, and binds it to dgStoreLocator, or
    ''' shows the empty-result message. Errors are rethrown so the calling search method writes its
    ''' own numbered note.
    ''' </summary>
    Private Sub XMLReader(ByVal strXML As String)
        Dim reader As System.Xml.XmlTextReader = Nothing
        Dim ds As New Data.DataSet
        Dim strmReader As System.IO.StringReader
        Dim dv As Data.DataView
        Try
            ' An empty string is treated the same as a result with no rows.
            If strXML <> "" Then
                strmReader = New System.IO.StringReader(strXML)
                reader = New System.Xml.XmlTextReader(strmReader)
                ' With no resolver set, the reader does not fetch external resources that the XML
                ' refers to.
                reader.XmlResolver = Nothing
                ds.ReadXml(reader)

                ' ReadXml creates tables from the elements it finds; if the XML yields no table,
                ' Tables(0) throws, and the caller reports it.
                If ds.Tables(0).Rows.Count > 0 Then
                    dgStoreLocator.Visible = True
                    lblSort.Visible = True
                    ddlSort.Visible = True
                    ' Preferred rows always sort first, then rows are ordered by the column chosen
                    ' in ddlSort; for the Address item the expression is "PREFERRED DESC,
                    ' ADDRESS1". The result XML therefore needs a PREFERRED column and a column
                    ' matching each sort value.
                    ds.Tables(0).DefaultView.Sort = "PREFERRED DESC, " & ddlSort.SelectedValue.ToUpper
                    dv = ds.Tables(0).DefaultView

                    dgStoreLocator.DataSource = dv
                Else
                    ' When there are no rows, the grid and sort controls are hidden and the
                    ' configurable MSGRESULTEMPTY text, or the built-in status, is shown.
                    dgStoreLocator.Visible = False
                    ddlSort.Visible = False
                    lblSort.Visible = False

                    If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MSGRESULTEMPTY"), True) = "" Then
                        lblMessage.Text = "Status: No store or dealer found."
                    Else
                        lblMessage.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MSGRESULTEMPTY"), True)
                    End If
                End If

                ' The grid rejects a CurrentPageIndex beyond its page count. For example, after
                ' paging to index 3, a new search that returns 12 rows with a page size of 10 has
                ' only 2 pages, so the first bind fails and the retry starts again at page 0.
                Try
                    dgStoreLocator.DataBind()
                Catch ex As Exception
                    dgStoreLocator.CurrentPageIndex = 0
                    dgStoreLocator.DataBind()
                End Try

            Else
                dgStoreLocator.Visible = False
                ddlSort.Visible = False
                lblSort.Visible = False

                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MSGRESULTEMPTY"), True) = "" Then
                    lblMessage.Text = "Status: No store or dealer found."
                Else
                    lblMessage.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MSGRESULTEMPTY"), True)
                End If
            End If

        Catch ex As Exception
            ' Throw with no argument keeps the original stack trace for the caller's note.
            Throw
        Finally
            strmReader = Nothing
            reader = Nothing

            If ds IsNot Nothing Then
                ds.Dispose()
            End If

            If dv IsNot Nothing Then
                dv.Dispose()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Handles the city/state search; either a city or a state alone is enough to search.
    ''' </summary>
    Private Sub btnCity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCity.Click
        lblMessage.Text = ""
        dgStoreLocator.DataSource = Nothing
        dgStoreLocator.DataBind()
        dgStoreLocator.Visible = False
        lblSort.Visible = False
        ddlSort.Visible = False
        If txtCity.Text <> "" Or txtState.Text <> "" Then
            BindStoreLocatorAdvance()
        Else
            ' A non-empty MSGMISSINGPARAM replaces the built-in message.
            If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MSGMISSINGPARAM"), True) = "" Then
                lblMessage.Text = "Status: Please fill in at least one search option."
            Else
                lblMessage.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MSGMISSINGPARAM"), True)
            End If
        End If

        ' Same cleanup as btnZipCode_Click: the rows were already created by the bind inside the
        ' search.
        dgStoreLocator.DataSource = Nothing
        dgStoreLocator.Dispose()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' This handler is Public and has no Handles clause, so it runs only when it is attached to the
    ''' grid's page event by name.
    ''' </summary>
    Public Sub dgStoreLocator_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        ' The new page index is stored before rebinding because DataBind reads CurrentPageIndex.
        ' The search is then run again in the mode whose panel is visible, so paging keeps the
        ' current criteria and sort.
        dgStoreLocator.CurrentPageIndex = e.NewPageIndex

        If pnlAdvance.Visible = True Then
            BindStoreLocatorAdvance()
        Else
            BindStoreLocator()
        End If
    End Sub

    ''' <summary>
    ''' Formats each grid row as it is bound: header labels and colour, row colours with a darker
    ''' shade for preferred stores, the map link, and per-field visibility with leading labels. The
    ''' header row returns after its own step, as do all other non-data rows.
    ''' </summary>
    Public Sub Item_Bound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' These built-in leading texts, and the raw MEASUREMENT unit, are replaced by CUSTOM*
        ' values when the configuration has more than 39 columns.
        Dim webSiteLeadingText As String = "Web Site"
        Dim emailLeadingText As String = "Email"
        Dim telLeadingText As String = "Tel No"
        Dim faxLeadingText As String = "Fax No"
        Dim lblIPreferred As New Label
        Dim lblIZipCode As New Label
        Dim lblIName As New Label
        Dim lblIAddress1 As New Label
        Dim lblIAddress2 As New Label
        Dim lblICity As New Label
        Dim lblIState As New Label
        Dim lblICountry As New Label
        Dim lblITelNo As New Label
        Dim lblIFaxNo As New Label
        Dim lblIEmail As New Label
        Dim lblIWebSite As New Label
        Dim lblICustom1 As New Label
        Dim lblICustom2 As New Label
        Dim lblICustom3 As New Label
        Dim lblICustom4 As New Label
        Dim lblICustom5 As New Label
        Dim lblIDistance As New Label
        Dim hplIViewMap As New HyperLink
        Dim measurement As String = ""
        Dim strAddress As String = ""
        Try
            If dsConfiguration.Tables(0).Rows.Count > 0 Then
                measurement = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MEASUREMENT"), True)
                If dsConfiguration.Tables(0).Columns.Count > 39 Then
                    webSiteLeadingText = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMWEBSITE"), True)
                    emailLeadingText = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMEMAIL"), True)
                    telLeadingText = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMTELNO"), True)
                    faxLeadingText = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMFAXNO"), True)

                    If measurement = "miles" Then
                        measurement = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMMILES"), True)
                    Else
                        measurement = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMKILOMETERS"), True)
                    End If
                End If

                ' Header cells 1 and 2 take STOREHEADER and DISTANCEHEADER, and a non-empty
                ' HEADERCOLOR name is passed to Color.FromName.
                If e.Item.ItemType = ListItemType.Header Then
                    e.Item.Cells(1).Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("STOREHEADER"), True)
                    e.Item.Cells(2).Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DISTANCEHEADER"), True)
                    If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("HEADERCOLOR"), True) <> "" Then
                        e.Item.BackColor = Drawing.Color.FromName(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("HEADERCOLOR"), True))
                    End If
                End If

                ' Only Item and AlternatingItem rows go on; every other row type keeps its default
                ' rendering.
                If e.Item.ItemType <> ListItemType.Item And e.Item.ItemType <> ListItemType.AlternatingItem Then Exit Sub

                ' A lblIPreferred text of "0" marks a regular store; any other value gets the row
                ' colour darkened by PreferredColor.
                lblIPreferred = CType(e.Item.FindControl("lblIPreferred"), Label)

                ' Item rows take ODDCOLOR and AlternatingItem rows take EVENCOLOR; an empty colour
                ' leaves the grid's own styling in place.
                If e.Item.ItemType = ListItemType.Item Then
                    If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ODDCOLOR"), True) <> "" Then
                        If lblIPreferred.Text = "0" Then
                            e.Item.BackColor = Drawing.Color.FromName(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ODDCOLOR"), True))
                        Else
                            e.Item.BackColor = Drawing.Color.FromName(PreferredColor(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ODDCOLOR"), True)))
                        End If
                    End If
                Else
                    If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("EVENCOLOR"), True) <> "" Then
                        If lblIPreferred.Text = "0" Then
                            e.Item.BackColor = Drawing.Color.FromName(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("EVENCOLOR"), True))
                        Else
                            e.Item.BackColor = Drawing.Color.FromName(PreferredColor(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("EVENCOLOR"), True)))
                        End If
                    End If
                End If

                lblIZipCode = CType(e.Item.FindControl("lblIZipCode"), Label)
                lblIName = CType(e.Item.FindControl("lblIName"), Label)
                lblIAddress1 = CType(e.Item.FindControl("lblIAddress1"), Label)
                lblIAddress2 = CType(e.Item.FindControl("lblIAddress2"), Label)
                lblICity = CType(e.Item.FindControl("lblICity"), Label)
                lblIState = CType(e.Item.FindControl("lblIState"), Label)
                lblICountry = CType(e.Item.FindControl("lblICountry"), Label)
                lblITelNo = CType(e.Item.FindControl("lblITelNo"), Label)
                lblIFaxNo = CType(e.Item.FindControl("lblIFaxNo"), Label)
                lblIEmail = CType(e.Item.FindControl("lblIEmail"), Label)
                lblIWebSite = CType(e.Item.FindControl("lblIWebSite"), Label)
                lblICustom1 = CType(e.Item.FindControl("lblICustom1"), Label)
                lblICustom2 = CType(e.Item.FindControl("lblICustom2"), Label)
                lblICustom3 = CType(e.Item.FindControl("lblICustom3"), Label)
                lblICustom4 = CType(e.Item.FindControl("lblICustom4"), Label)
                lblICustom5 = CType(e.Item.FindControl("lblICustom5"), Label)
                lblIDistance = CType(e.Item.FindControl("lblIDistance"), Label)
                hplIViewMap = CType(e.Item.FindControl("hplIViewMap"), HyperLink)
                ' All row controls are looked up by ID, so the row template must contain controls
                ' with exactly these IDs and types.
                Dim imgIMap As Image = CType(e.Item.FindControl("imgIMap"), Image)

                'Show or hide map
                If CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("SHOWMAP"), False)) = 1 Then
                    imgIMap.Visible = True
                    hplIViewMap.Visible = True
                Else
                    imgIMap.Visible = False
                    hplIViewMap.Visible = False
                End If

                ' NEWPAGE 1 opens the map in a new window; otherwise it opens in the same frame.
                If CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("NEWPAGE"), False)) = 1 Then
                    hplIViewMap.Target = "_blank"
                Else
                    hplIViewMap.Target = "_self"
                End If
                hplIViewMap.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MAPTEXT"), True)

                ' The map link is built from the raw field texts before the code below appends
                ' "<BR>" and leading labels, so this block must stay ahead of it. ACTIVE picks the
                ' URL form: 1 uses the GOOGLEMAP host with a single q parameter, 2 uses the
                ' MAPQUEST host with separate fields, and any other value uses the YAHOOMAP host.
                If CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ACTIVE"), False)) = 1 Then
                    If lblIAddress2.Text <> "" Then
                        ' Each non-empty part is URL-encoded and followed by a space, in the order
                        ' address 2, city, state, ZIP. With address 1 "A" and city "B" only, the
                        ' query becomes "?q=A B" plus the space added after the city.
                        strAddress = System.Web.HttpUtility.UrlEncode(lblIAddress2.Text) & " "
                    End If

                    If lblICity.Text <> "" Then
                        strAddress &= System.Web.HttpUtility.UrlEncode(lblICity.Text) & " "
                    End If

                    If lblIState.Text <> "" Then
                        strAddress &= System.Web.HttpUtility.UrlEncode(lblIState.Text) & " "
                    End If

                    If lblIZipCode.Text <> "" Then
                        strAddress &= System.Web.HttpUtility.UrlEncode(lblIZipCode.Text)
                    End If

                    hplIViewMap.NavigateUrl = "http://" & GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("GOOGLEMAP"), True) & "?q=" & System.Web.HttpUtility.UrlEncode(lblIAddress1.Text) & " " & strAddress
                ElseIf CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ACTIVE"), False)) = 2 Then
                    hplIViewMap.NavigateUrl = "http://" & GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MAPQUEST"), True) & "?formtype=address&country=" & System.Web.HttpUtility.UrlEncode(lblICountry.Text) & "&address=" & System.Web.HttpUtility.UrlEncode(lblIAddress1.Text & " " & lblIAddress2.Text) & "&city=" & System.Web.HttpUtility.UrlEncode(lblICity.Text) & "&state=" & System.Web.HttpUtility.UrlEncode(lblIState.Text) & "&zipcode=" & System.Web.HttpUtility.UrlEncode(lblIZipCode.Text)
                Else
                    ' The csz parameter gets only the ZIP code here.
                    hplIViewMap.NavigateUrl = "http://" & GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("YAHOOMAP"), True) & "?addr=" & System.Web.HttpUtility.UrlEncode(lblIAddress1.Text & " " & lblIAddress2.Text) & "&csz=" & System.Web.HttpUtility.UrlEncode(lblIZipCode.Text) & "&country=" & System.Web.HttpUtility.UrlEncode(lblICountry.Text)
                End If

                ' Each standard field is hidden when it is empty or when its ENABLE* flag is 0.
                ' Name, both address lines and country end with "<BR>" to start a new line, while
                ' city, state and ZIP code stay on one line.
                If lblIName.Text = "" Or CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLENAME"), False)) = 0 Then
                    lblIName.Visible = False
                Else
                    lblIName.Text &= "<BR>"
                End If
                If lblIAddress1.Text = "" Or CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEADDRESS1"), False)) = 0 Then
                    lblIAddress1.Visible = False
                Else
                    lblIAddress1.Text &= "<BR>"
                End If
                If lblIAddress2.Text = "" Or CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEADDRESS2"), False)) = 0 Then
                    lblIAddress2.Visible = False
                Else
                    lblIAddress2.Text &= "<BR>"
                End If
                If lblICity.Text = "" Or CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECITY"), False)) = 0 Then
                    lblICity.Visible = False
                End If
                If lblIState.Text = "" Or CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLESTATE"), False)) = 0 Then
                    lblIState.Visible = False
                End If
                If lblIZipCode.Text = "" Or CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEZIPCODE"), False)) = 0 Then
                    lblIZipCode.Visible = False
                End If
                If lblICountry.Text = "" Or CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECOUNTRY"), False)) = 0 Then
                    lblICountry.Visible = False
                Else
                    lblICountry.Text &= "<BR>"
                End If
                If lblITelNo.Text = "" Or CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLETELNO"), False)) = 0 Then
                    lblITelNo.Visible = False
                Else
                    ' Telephone and fax are prefixed with their leading label, as in "Tel No: "
                    ' followed by the number.
                    lblITelNo.Text = telLeadingText & ": " & lblITelNo.Text & "<BR>"
                End If
                If lblIFaxNo.Text = "" Or CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEFAXNO"), False)) = 0 Then
                    lblIFaxNo.Visible = False
                Else
                    lblIFaxNo.Text = faxLeadingText & ": " & lblIFaxNo.Text & "<BR>"
                End If

                If lblIEmail.Text = "" Or CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEEMAIL"), False)) = 0 Then
                    lblIEmail.Visible = False
                Else
                    ' The email address becomes a mailto link and the website becomes a new-window
                    ' link; the stored text is used both as the target and as the visible text.
                    lblIEmail.Text = emailLeadingText & ": <A href=""mailto:" & lblIEmail.Text & """>" & lblIEmail.Text & "</A><BR>"
                End If
                If lblIWebSite.Text = "" Or CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEWEBSITE"), False)) = 0 Then
                    lblIWebSite.Visible = False
                Else
                    lblIWebSite.Text = webSiteLeadingText & ": <A href=""" & lblIWebSite.Text & """ target=""_blank"">" & lblIWebSite.Text & "</A><BR>"
                End If

                ' For custom fields, the ENABLECUSTOMn column holds the label itself rather than a
                ' 0/1 flag. An empty label hides the field; otherwise the field shows as "label:
                ' value".
                If lblICustom1.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM1"), True) = "" Then
                    lblICustom1.Visible = False
                Else
                    lblICustom1.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM1"), True) & ": " & lblICustom1.Text & "<BR>"
                End If
                If lblICustom2.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM2"), True) = "" Then
                    lblICustom2.Visible = False
                Else
                    lblICustom2.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM2"), True) & ": " & lblICustom2.Text & "<BR>"
                End If
                If lblICustom3.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM3"), True) = "" Then
                    lblICustom3.Visible = False
                Else
                    lblICustom3.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM3"), True) & ": " & lblICustom3.Text & "<BR>"
                End If
                If lblICustom4.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM4"), True) = "" Then
                    lblICustom4.Visible = False
                Else
                    lblICustom4.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM4"), True) & ": " & lblICustom4.Text & "<BR>"
                End If
                If lblICustom5.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM5"), True) = "" Then
                    lblICustom5.Visible = False
                Else
                    lblICustom5.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM5"), True) & ": " & lblICustom5.Text & "<BR>"
                End If

                ' A distance of "9999" marks a row with no computed distance: the ZIP panel shows
                ' "- " and the unit, while the city/state panel shows nothing. Any other value
                ' gets the unit appended, as in "12.5" followed by a space and the unit text.
                If lblIDistance.Text = "9999" Then
                    If pnlBasic.Visible = True Then
                        lblIDistance.Text = "- " & measurement
                    Else
                        lblIDistance.Text = ""
                    End If
                Else
                    lblIDistance.Text = lblIDistance.Text & " " & measurement
                End If
            End If
        Catch ex As Exception
            intCount += 1
            Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": Item_Bound-" & ex.Message & "</font></center><br>")
        Finally
            lblIPreferred = Nothing
            lblIZipCode = Nothing
            lblIName = Nothing
            lblIAddress1 = Nothing
            lblIAddress2 = Nothing
            lblICity = Nothing
            lblIState = Nothing
            lblICountry = Nothing
            lblITelNo = Nothing
            lblIFaxNo = Nothing
            lblIEmail = Nothing
            lblIWebSite = Nothing
            lblICustom1 = Nothing
            lblICustom2 = Nothing
            lblICustom3 = Nothing
            lblICustom4 = Nothing
            lblICustom5 = Nothing
            lblIDistance = Nothing
            hplIViewMap = Nothing
            strAddress = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Changing the sort runs the visible mode's search again, since XMLReader applies
    ''' ddlSort.SelectedValue only when it binds.
    ''' </summary>
    Private Sub ddlSort_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlSort.SelectedIndexChanged
        If pnlBasic.Visible = True Then
            BindStoreLocator()
        Else
            BindStoreLocatorAdvance()
        End If
    End Sub

    ''' <summary>
    ''' Checks appSettings for the connection keys of the chosen database type and, outside Live
    ''' mode, that the ZIP lookup returns rows. Each problem writes one note and returns False, and
    ''' the first problem found ends the checks.
    ''' </summary>
    Private Function CheckWebConfig() As Boolean
        Try
            ' strConnType must exist. access, mysql and mssql are matched case-insensitively
            ' through ToLower, and each needs its two connection keys; any other type skips the
            ' key checks.
            If System.Configuration.ConfigurationManager.AppSettings("strConnType") Is Nothing Then
                intCount += 1
                Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": StrConnType is missing at Web.config</span></center><br>")
                Return False
            Else
                If System.Configuration.ConfigurationManager.AppSettings("strConnType").ToLower = "access" Then
                    If System.Configuration.ConfigurationManager.AppSettings("strConnStoreLocatorAccess") Is Nothing Then
                        intCount += 1
                        Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": strConnStoreLocatorAccess is missing at Web.config</span></center><br>")
                        Return False
                    End If
                    ' AppSettings lookups ignore key case, so this capitalised key matches the
                    ' lowercase spelling given in the note.
                    If System.Configuration.ConfigurationManager.AppSettings("StrConnEvtaDorAccess") Is Nothing Then
                        intCount += 1
                        Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": strConnEvtaDorAccess is missing at Web.config</span></center><br>")
                        Return False
                    End If
                ElseIf System.Configuration.ConfigurationManager.AppSettings("strConnType").ToLower = "mysql" Then
                    If System.Configuration.ConfigurationManager.AppSettings("strConnStoreLocatorMySQL") Is Nothing Then
                        intCount += 1
                        Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": strConnStoreLocatorMySQL is missing at Web.config</span></center><br>")
                        Return False
                    End If
                    If System.Configuration.ConfigurationManager.AppSettings("StrConnEvtaDorMySQL") Is Nothing Then
                        intCount += 1
                        Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": strConnEvtaDorMySQL is missing at Web.config</span></center><br>")
                        Return False
                    End If
                ElseIf System.Configuration.ConfigurationManager.AppSettings("strConnType").ToLower = "mssql" Then
                    If System.Configuration.ConfigurationManager.AppSettings("strConnStoreLocatorMsSQL") Is Nothing Then
                        intCount += 1
                        Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": strConnStoreLocatorMsSQL is missing at Web.config</span></center><br>")
                        Return False
                    End If
                    If System.Configuration.ConfigurationManager.AppSettings("strConnEvtaDorMsSQL") Is Nothing Then
                        intCount += 1
                        Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": strConnEvtaDorMsSQL is missing at Web.config</span></center><br>")
                        Return False
                    End If
                End If

                ' Live mode returns True here without running the ZIP lookup.
                If Application("Live") = True Then
                    'Exit check for EvtaDor Live
                    Return True
                End If
                'Check ZIP codes database
                Try
                    ' Runs a lookup with a fixed filter. Zero rows produce the incomplete-database
                    ' note unless Evaluation is set, and any exception, such as a bad connection
                    ' string, produces the connection note.
                    Dim evtaDor As New Wellatro.Lookup.EvtaDor
                    Dim dsZip As Data.DataSet = GarreNex.getEvtaDor(evtaDor, "AND ZIP_CODE = '80001' OR ZIP_CODE = 'A0A 1A0'")
                    If dsZip.Tables(0).Rows.Count = 0 Then
                        ' Evaluation is set earlier in Page_Init when registration fails, so
                        ' unregistered installs never see this note.
                        If Evaluation = False Then
                            intCount += 1
                            Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": The ZIP codes database in the Store Locator component is incomplete. You may query the sample database from ZIP Code 00501 to 46308. Please download the complete database from our server and import it again.</span></center><br>")
                            Return False
                        End If
                    End If
                Catch ex As Exception
                    intCount += 1
                    Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": Failed to connect EvtaDor database. Please double check the database connection string in Web.config.</span></center><br>")
                    Return False
                End Try
                ' True is returned only when the keys are present and the ZIP lookup either found
                ' rows or ran in evaluation mode.
                Return True
            End If
        Catch ex As Exception
            intCount += 1
            Response.Write("<center><span class=""fontredsmall"">Note " & intCount & ": CheckWebConfig-" & ex.Message & "</span></center><br>")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Releases the configuration DataSet and the GarreNex reference at the end of each request;
    ''' the next request's control instance builds both again.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        dsConfiguration.Clear()
        dsConfiguration.Dispose()
        GarreNex = Nothing
    End Sub

    ''' <summary>
    ''' Wraps a category value in single quotes for the category filter string. Single quotes are
    ''' doubled, and when strConnType is mysql, backslashes are doubled first. For example, Kid's
    ''' becomes 'Kid''s', and under mysql a\b becomes 'a\\b'.
    ''' </summary>
    Private Function QuoteCategory(ByVal value As String) As String
        Dim escaped As String = value
        Dim connType As String = System.Configuration.ConfigurationManager.AppSettings("strConnType")
        If connType IsNot Nothing AndAlso connType.ToLower = "mysql" Then
            escaped = escaped.Replace("\", "\\")
        End If
        escaped = escaped.Replace("'", "''")
        Return "'" & escaped & "'"
    End Function

    ''' <summary>
    ''' Darkens a colour string by one step per character. The replacements run from 1 upward, so
    ''' each digit 1-9 and each uppercase letter A-F drops by one without being changed twice, while
    ''' 0 and every other character, lowercase letters included, stay as they are. For example,
    ''' "#FFCC99" becomes "#EEBB88", and an empty string is returned unchanged.
    ''' </summary>
    Private Function PreferredColor(ByVal strColor As String) As String
        If strColor <> "" Then
            strColor = strColor.Replace("1", "0").Replace("2", "1").Replace("3", "2").Replace("4", "3").Replace("5", "4").Replace("6", "5").Replace("7", "6").Replace("8", "7").Replace("9", "8").Replace("A", "9").Replace("B", "A").Replace("C", "B").Replace("D", "C").Replace("E", "D").Replace("F", "E")
        End If
        Return strColor
    End Function

    ''' <summary>
    ''' Each of these handlers keeps its list enabled only while its checkbox is ticked, the same
    ''' rule BindMiles and BindRecords apply when the page first loads.
    ''' </summary>
    Protected Sub chkMiles_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMiles.CheckedChanged
        'enable or disable miles dropdown
        ddlMiles.Enabled = chkMiles.Checked
    End Sub

    Protected Sub chkRecords_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkRecords.CheckedChanged
        'enable or disable record dropdown
        ddlRecords.Enabled = chkRecords.Checked
    End Sub

    ''' <summary>
    ''' Only the advanced panel's record list is toggled here; chkRecords_CheckedChanged controls
    ''' the basic panel's list separately.
    ''' </summary>
    Protected Sub chkRecords1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkRecords1.CheckedChanged
        'enable or disable record dropdown
        ddlRecords1.Enabled = chkRecords1.Checked
    End Sub
End Class
