Imports System.Configuration
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Xml
''' <summary>
''' Search page that reads one configuration row and uses it to build the form, its labels and its
''' options, then calls StoreLocator.Component.GetStoreLocator and shows the XML result in
''' dgStoreLocator. Two forms share one grid: a basic form for ZIP and radius, and an advanced form
''' for city and state. Many configuration columns are read only when the configuration table has
''' more than 39 columns; with fewer, built-in English labels and lists are used instead.
''' </summary>
Public Class PreviewAdmin
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Instance helper used for the DBNull reads of configuration cells and for the
    ''' getConfiguration and getCategories lookups. StoreCategories is read through the type name
    ''' rather than through this instance.
    ''' </summary>
    Dim GarreNex As New Wellatro.GarreNex
#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, so dsConfiguration is reloaded before Page_Load
    ''' and before any click handler reads dsConfiguration.Tables(0).Rows(0). The category check
    ''' lists are rebound here in Init, which comes before posted selections are applied to them.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
        BindSetting()
        BindCategories()
    End Sub

#End Region

    ''' <summary>
    ''' Starts as an empty DataSet with no tables. BindSetting replaces it with the loaded
    ''' configuration. If BindSetting fails before that assignment, the table count stays 0, and
    ''' Page_Load treats that as the signal to skip the rest of its setup.
    ''' </summary>
    Private dsConfiguration As New DataSet
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Page.IsPostBack = False Then
            ' The banners appear when either the Demo or the Live application flag is True, and
            ' are cleared otherwise.
            If Application("Demo") = True Or Application("Live") = True Then
                litBanner1.Text = "<a href=""http://www.storelocator.example"" target=""_blank""><img border=""0"" src=""http://storelocator.example/images/StoreLocatorBanner.gif"" /></a>"
                litBanner2.Text = "<a href=""http://www.storelocator.example"" target=""_blank""><img border=""0"" src=""http://storelocator.example/images/StoreLocatorBanner.gif"" /></a>"
            Else
                litBanner1.Text = ""
                litBanner2.Text = ""
            End If
            ' The Nothing check guards the comparison, so the "Powered By" links are set only when
            ' the Live flag exists and is True.
            If Not Application("Live") Is Nothing Then
                If Application("Live") = True Then
                    lblEvtaDor.Text = "<a href=""http://www.storelocator.example/storelocatorlive.htm"" target=""_blank"">Powered By EvtaDor Store Locator Live</a>"
                    lblEvtaDor1.Text = "<a href=""http://www.storelocator.example/storelocatorlive.htm"" target=""_blank"">Powered By EvtaDor Store Locator Live</a>"
                End If
            End If
            ' This stops setup when BindSetting produced no configuration tables, because every
            ' Bind method below indexes Tables(0) and would throw.
            If dsConfiguration.Tables.Count = 0 Then Exit Sub
            ' The order matters. BindMiles and BindRecords must fill their dropdowns before
            ' BindQueryString selects items by index. BindSort must fill ddlSort before any search
            ' triggered from the query string, because XMLReader sorts on ddlSort.SelectedValue.
            BindMiles()
            BindRecords()
            BindSort()
            BindQueryString()
        End If
    End Sub

    ''' <summary>
    ''' Pre-fills the forms from request parameters so a search can be started from a link or an
    ''' external form post. For each key the query string wins over the posted form. A search runs
    ''' only when a nonzero uid arrives together with a ZIP, a city or a state.
    ''' </summary>
    Private Sub BindQueryString()
        Dim strCity As String = ""
        Dim strState As String = ""
        Dim strZIP As String = ""
        ' -2 marks a parameter that was not supplied, and in that case the dropdown keeps its
        ' configured default. A supplied -1 means the option is explicitly switched off.
        Dim intRange As Integer = -2
        Dim intRecord As Integer = -2
        ' This stays 0 when no uid is supplied, and 0 blocks the automatic search further down.
        Dim intUserID As Integer
        Try
            If Not Request.QueryString("zip") Is Nothing Then
                strZIP = Request.QueryString("zip")
            ElseIf Not Request.Form("zip") Is Nothing Then
                strZIP = Request.Form("zip")
            End If

            If Not Request.QueryString("city") Is Nothing Then
                strCity = Request.QueryString("city")
            ElseIf Not Request.Form("city") Is Nothing Then
                strCity = Request.Form("city")
            End If

            If Not Request.QueryString("state") Is Nothing Then
                strState = Request.QueryString("state")
            ElseIf Not Request.Form("state") Is Nothing Then
                strState = Request.Form("state")
            End If

            If Not Request.QueryString("range") Is Nothing Then
                ' CInt throws on text that is not numeric. The Catch below reports the error, and
                ' every field after this one is left unfilled.
                intRange = CInt(Request.QueryString("range"))
            ElseIf Not Request.Form("range") Is Nothing Then
                intRange = CInt(Request.Form("range"))
            End If

            If Not Request.QueryString("record") Is Nothing Then
                intRecord = CInt(Request.QueryString("record"))
            ElseIf Not Request.Form("record") Is Nothing Then
                intRecord = CInt(Request.Form("record"))
            End If

            If Not Request.QueryString("uid") Is Nothing Then
                intUserID = CInt(Request.QueryString("uid"))
            ElseIf Not Request.Form("uid") Is Nothing Then
                intUserID = CInt(Request.Form("uid"))
            End If

            txtZIPCode.Text = strZIP
            txtCity.Text = strCity
            txtState.Text = strState
            ' The range parameter is a list index, not a distance value. With the default list
            ' "5,10,25,50,100,250", range=2 selects 25. A range past the end is clamped to the
            ' last item: range=9 selects index 5, which is 250. Any supplied value other than -1
            ' also ticks the checkbox.
            If Not intRange = -2 Then
                If Not intRange = -1 Then
                    If Not intRange > ddlMiles.Items.Count - 1 Then
                        ddlMiles.SelectedIndex = intRange
                    Else
                        ddlMiles.SelectedIndex = ddlMiles.Items.Count - 1
                    End If
                    chkMiles.Checked = True
                Else
                    chkMiles.Checked = False
                End If
            End If

            ' Works the same way as range, but applies the same index to both record dropdowns and
            ' both checkboxes, so the basic and advanced forms stay in step. Negative values other
            ' than -1 and -2 are passed to SelectedIndex unchanged.
            If Not intRecord = -2 Then
                If Not intRecord = -1 Then
                    If intRecord <= ddlRecords.Items.Count - 1 Then
                        ddlRecords.SelectedIndex = intRecord
                        ddlRecords1.SelectedIndex = intRecord
                    Else
                        ddlRecords.SelectedIndex = ddlRecords.Items.Count - 1
                        ddlRecords1.SelectedIndex = ddlRecords1.Items.Count - 1
                    End If
                    chkRecords.Checked = True
                    chkRecords1.Checked = True
                Else
                    chkRecords.Checked = False
                    chkRecords1.Checked = False

                End If
            End If

            ' A ZIP takes precedence: when both a ZIP and a city or state are given, only the
            ' basic search runs. The panel is switched before the bind call, because Item_Bound
            ' checks pnlBasic.Visible to decide how to show the distance marker.
            If strZIP <> "" And intUserID <> 0 Then
                pnlBasic.Visible = True
                pnlAdvance.Visible = False
                BindStoreLocator()
            ElseIf (strCity <> "" Or strState <> "") And intUserID <> 0 Then
                pnlBasic.Visible = False
                pnlAdvance.Visible = True
                BindStoreLocatorAdvance()
            End If
        Catch ex As Exception
            ' Catches conversion errors from the CInt calls and any error raised by the search.
            ' The message is HTML-encoded before it is written into the page.
            Response.Write("BindQueryString-" & HttpUtility.HtmlEncode(ex.Message))
        Finally
            strZIP = Nothing
            intRange = Nothing
            intRecord = Nothing
            intUserID = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills ddlSort with display texts whose values are the result column names. XMLReader
    ''' upper-cases the selected value and sorts on it, so "Address" sorts on ADDRESS1.
    ''' </summary>
    Private Sub BindSort()
        Try
            ' With 39 or fewer configuration columns the custom labels do not exist, so fixed
            ' English texts are used. Only Address needs an explicit value; for the others the
            ' text already serves as the column name.
            If dsConfiguration.Tables(0).Columns.Count <= 39 Then
                ddlSort.Items.Add("Distance")
                ddlSort.Items.Add("Name")
                ddlSort.Items.Add("Address")
                ddlSort.Items.FindByText("Address").Value = "Address1"
                ddlSort.Items.Add("City")
                ddlSort.Items.Add("State")
                ddlSort.Items.Add("Country")
            Else
                ' Each custom label is added and then located again by its text so its value can
                ' be set. FindByText returns the first match, so the six custom texts must be
                ' distinct for each item to keep its own value.
                ddlSort.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMSORTDISTANCE"), True))
                ddlSort.Items.FindByText(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMSORTDISTANCE"), True)).Value = "Distance"

                ddlSort.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMSORTNAME"), True))
                ddlSort.Items.FindByText(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMSORTNAME"), True)).Value = "Name"

                ddlSort.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMSORTADDRESS"), True))
                ddlSort.Items.FindByText(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMSORTADDRESS"), True)).Value = "Address1"

                ddlSort.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMSORTCITY"), True))
                ddlSort.Items.FindByText(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMSORTCITY"), True)).Value = "City"

                ddlSort.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMSORTSTATE"), True))
                ddlSort.Items.FindByText(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMSORTSTATE"), True)).Value = "State"

                ddlSort.Items.Add(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMSORTCOUNTRY"), True))
                ddlSort.Items.FindByText(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMSORTCOUNTRY"), True)).Value = "Country"
            End If
        Catch ex As Exception
            Response.Write("BindSort-" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Writes a red notice for each connection setting missing from appSettings. In VB, comparing a
    ''' string to Nothing with = is also true for an empty string, so blank entries are reported
    ''' too. The type is lower-cased, so "Access", "MySQL" and "MsSQL" match in any case.
    ''' </summary>
    Private Sub CheckWebConfig()
        Try
            If ConfigurationManager.AppSettings("strConnType") = Nothing Then
                Response.Write("<font color=""red"">StrConnType is missing at Web.config</font><br>")
                ' Stops the checks when the type is missing, because the later ToLower calls would
                ' fail on Nothing.
                Exit Sub
            ElseIf ConfigurationManager.AppSettings("strConnType").ToLower = "access" Then
                If ConfigurationManager.AppSettings("strConnStoreLocatorAccess") = Nothing Then
                    Response.Write("<font color=""red"">strConnStoreLocatorAccess is missing at Web.config</font><br>")
                End If
                If ConfigurationManager.AppSettings("StrConnEvtaDorAccess") = Nothing Then
                    Response.Write("<font color=""red"">strConnEvtaDorAccess is missing at Web.config</font><br>")
                End If
            End If
            If ConfigurationManager.AppSettings("strConnType").ToLower = "mysql" Then
                If ConfigurationManager.AppSettings("strConnStoreLocatorMySQL") = Nothing Then
                    Response.Write("<font color=""red"">strConnStoreLocatorMySQL is missing at Web.config</font><br>")
                End If
                If ConfigurationManager.AppSettings("StrConnEvtaDorMySQL") = Nothing Then
                    Response.Write("<font color=""red"">strConnEvtaDorMySQL is missing at Web.config</font><br>")
                End If
            End If
            If ConfigurationManager.AppSettings("strConnType").ToLower = "mssql" Then
                If ConfigurationManager.AppSettings("strConnStoreLocatorMsSQL") = Nothing Then
                    Response.Write("<font color=""red"">strConnStoreLocatorMsSQL is missing at Web.config</font><br>")
                End If
                If ConfigurationManager.AppSettings("strConnEvtaDorMsSQL") = Nothing Then
                    Response.Write("<font color=""red"">strConnEvtaDorMsSQL is missing at Web.config</font><br>")
                End If
            End If
        Catch ex As Exception
            Response.Write("CheckWebConfig-" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the user whose configuration drives the page and loads that configuration into
    ''' dsConfiguration. Later sources override earlier ones: the default 1, then the query uid,
    ''' then Session WebUserID, then Session UserID. It also sets the grid page size, the logo, the
    ''' unit label and, when custom columns exist, every form caption.
    ''' </summary>
    Private Sub BindSetting()
        Dim objConfig As New Wellatro.Lookup.Configuration
        Try
            CheckWebConfig()
            objConfig.UserID = 1

            If Not Request.QueryString("uid") Is Nothing Then
                objConfig.UserID = CInt(Request.QueryString("uid"))
            End If

            If Not Session("WebUserID") Is Nothing Then
                objConfig.UserID = CInt(Session("WebUserID"))
            End If

            '@UserID Phase 1
            If Not Session("UserID") Is Nothing Then
                objConfig.UserID = CInt(Session("UserID"))
            End If

            ' A DataSet cached in Session takes precedence over the user id resolved above.
            dsConfiguration = CType(Session("Configuration"), DataSet)
            ' Without a signed-in session's copy, the configuration is read for the user found above.
            If dsConfiguration Is Nothing Then dsConfiguration = CType(GarreNex.getConfiguration(objConfig), DataSet)

            ' An empty configuration for the chosen user falls through to the Else branch. That
            ' branch reloads user 1's configuration and applies only the page size and logo.
            If dsConfiguration.Tables(0).Rows.Count > 0 Then
                ' FRONTENDMAXRECORD becomes the grid page size, so it controls how many results
                ' appear per page, separately from the record limit sent to the search.
                dgStoreLocator.PageSize = CInt(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("FRONTENDMAXRECORD"), False))
                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("LOGOLINK"), True) = "" Then
                    imgLogo.Visible = False
                Else
                    imgLogo.Visible = True
                    imgLogo.Src = "http://" & GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("LOGOLINK"), True)
                End If
                lblMeasurement.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MEASUREMENT"), True)
                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("HEADINGTEXT"), True) <> "" Then
                    lblHeadingText.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("HEADINGTEXT"), True)
                End If

                If dsConfiguration.Tables(0).Columns.Count > 39 Then
                    lblZIPCode.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMZIPCODE"), True)
                    chkMiles.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMDISTANCE"), True)
                    chkRecords.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMMAXRECORD"), True)
                    chkRecords1.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMMAXRECORD"), True)
                    btnZipCode.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMGO"), True)
                    btnCity.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMGO"), True)
                    lblCity.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMCITY"), True)
                    lblState.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSTATE"), True)
                    lblSort.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMSORTBY"), True) & ":"
                    ' The comparison with "miles" is case-sensitive. Any other MEASUREMENT value,
                    ' including "Miles", selects the kilometres caption.
                    If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("MEASUREMENT"), True) = "miles" Then
                        lblMeasurement.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMMILES"), True)
                    Else
                        lblMeasurement.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMKILOMETERS"), True)
                    End If
                    hplAdvance.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMADVANCESEARCH"), True)
                    hplBasic.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMBASICSEARCH"), True)
                    ' Category captions are set only when the category feature is on, matching
                    ' BindCategories, which hides those panels otherwise.
                    If Wellatro.GarreNex.StoreCategories Then
                        lblCategories.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMCATEGORIES"), True)
                        lblCategories1.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMCATEGORIES"), True)
                    End If
                End If
            Else '@UserID Phase 2
                objConfig.UserID = 1
                dsConfiguration = CType(GarreNex.getConfiguration(objConfig), DataSet)
                If dsConfiguration.Tables(0).Rows.Count > 0 Then
                    dgStoreLocator.PageSize = CInt(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("FRONTENDMAXRECORD"), False))
                    If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("LOGOLINK"), True) = "" Then
                        imgLogo.Visible = False
                    Else
                        imgLogo.Visible = True
                        imgLogo.Src = "http://" & GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("LOGOLINK"), True)
                    End If
                End If
            End If

        Catch ex As Exception
            ' The exception type is matched by its full name string rather than by a Catch clause.
            ' ODBC failures get a database-path hint, and every other error gets its encoded
            ' message.
            Dim strType As String = ex.GetType.FullName
            If strType = "System.Data.Odbc.OdbcException" Then
                Response.Write("<font color=""red"">Status: Unable to connect to the database. The database path might be incorrect. Please configure the database path at web.config.</font>")
            Else
                Response.Write("<font color=""red"">Unexpected Error:" & HttpUtility.HtmlEncode(ex.Message) & "</font>")
            End If
        Finally
            objConfig = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Loads the category list into both check lists, for the basic and advanced forms. Both panels
    ''' are hidden when the feature is off, when no categories come back, or when anything throws.
    ''' </summary>
    Private Sub BindCategories()
        Dim objStore As New Wellatro.Lookup.Store
        Try
            If Wellatro.GarreNex.StoreCategories = False Then
                pnlCategories.Visible = False
                pnlCategories1.Visible = False
                Return
            End If

            objStore.UserID = 1

            If Not Application("Live") Is Nothing Then
                If Application("Live") = True Then
                    ' Under Live the query uid is assigned directly. If uid is absent or not
                    ' numeric, the conversion throws, and the Catch hides both panels.
                    objStore.UserID = Request.QueryString("uid")
                End If
            End If
            Dim ds As DataSet = CType(GarreNex.getCategories(objStore), DataSet)
            If ds.Tables(0).Rows.Count > 0 Then
                pnlCategories.Visible = True
                chkCategories.DataSource = ds
                chkCategories.DataTextField = "CATEGORIES"
                chkCategories.DataBind()
                pnlCategories1.Visible = True
                chkCategories1.DataSource = ds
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
    ''' Builds the radius dropdown and applies DEFAULTRADIUS. With custom columns,
    ''' CUSTOMDISTANCERANGE replaces the default list entirely, and if it is empty the dropdown has
    ''' no items. Each item's text and value are the same string.
    ''' </summary>
    Private Sub BindMiles()
        Dim strDistanceRange As String = "5,10,25,50,100,250"
        Dim aryDistanceRange() As String
        Dim I As Integer
        Try
            If dsConfiguration.Tables(0).Columns.Count > 39 Then
                strDistanceRange = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMDISTANCERANGE"), True)
            End If
            If strDistanceRange <> "" Then
                aryDistanceRange = strDistanceRange.Split(",")
                For I = 0 To aryDistanceRange.Length - 1
                    ddlMiles.Items.Add(aryDistanceRange(I))
                Next
            End If

            ' DEFAULTRADIUS codes: 0 shows the option unticked with the first item selected. -1
            ' hides it and leaves it unticked, so BindStoreLocator sends 0 miles. -2 hides it but
            ' ticks it and replaces the list with SYSTEMDEFINERADIUS, so that fixed value is
            ' always the one sent.
            If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTRADIUS"), False) = 0 Then
                chkMiles.Checked = False
                lblMeasurement.Visible = True
                ddlMiles.SelectedIndex = 0
            ElseIf GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTRADIUS"), False) = -1 Then
                chkMiles.Visible = False
                ddlMiles.Visible = False
                chkMiles.Checked = False
                lblMeasurement.Visible = False
            ElseIf GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTRADIUS"), False) = -2 Then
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
                    ' Any other radius is matched against item values. A value that is not in the
                    ' list, such as 30 with the default list, makes SelectedValue throw, and the
                    ' inner Catch falls back to index 0, which is 5.
                    ddlMiles.SelectedValue = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("DEFAULTRADIUS"), False)
                Catch ex As Exception
                    ddlMiles.SelectedIndex = 0
                End Try
            End If
            ' The dropdown is enabled only while its checkbox is ticked. chkMiles_CheckedChanged
            ' keeps the same rule afterwards.
            ddlMiles.Enabled = chkMiles.Checked
        Catch ex As Exception
            Response.Write(ex.Message)
        Finally
            strDistanceRange = Nothing
            aryDistanceRange = Nothing
            I = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Works the same way as BindMiles, but for the record limit, and fills both ddlRecords and
    ''' ddlRecords1 from one range so the two forms offer identical choices. DEFAULTMAXRECORD uses
    ''' the same codes: 0 means unticked, -1 means hidden and off, -2 means hidden and fixed to
    ''' SYSTEMDEFINEMAXRECORD, and any other value is selected by value.
    ''' </summary>
    Private Sub BindRecords()
        Dim strMaxRecordRange As String = "5,10,25,50,100,250"
        Dim aryMaxRecordRange() As String
        Dim I As Integer
        Try
            If dsConfiguration.Tables(0).Columns.Count > 39 Then
                strMaxRecordRange = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("CUSTOMMAXRECORDRANGE"), True)
            End If
            If strMaxRecordRange <> "" Then
                aryMaxRecordRange = strMaxRecordRange.Split(",")
                For I = 0 To aryMaxRecordRange.Length - 1
                    ddlRecords.Items.Add(aryMaxRecordRange(I))
                    ddlRecords1.Items.Add(aryMaxRecordRange(I))
                Next

            End If


            If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTMAXRECORD"), False) = 0 Then
                chkRecords.Checked = False
                ddlRecords.SelectedIndex = 0
                chkRecords1.Checked = False
                ddlRecords1.SelectedIndex = 0
            ElseIf GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTMAXRECORD"), False) = -1 Then
                chkRecords.Visible = False
                ddlRecords.Visible = False
                chkRecords.Checked = False
                chkRecords1.Visible = False
                ddlRecords1.Visible = False
                chkRecords1.Checked = False
            ElseIf GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DEFAULTMAXRECORD"), False) = -2 Then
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
                    ' A default that is not in the list makes the first assignment throw. Both
                    ' dropdowns then fall back to index 0 together.
                    ddlRecords.SelectedValue = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("DEFAULTMAXRECORD"), False)
                    ddlRecords1.SelectedValue = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("DEFAULTMAXRECORD"), False)
                Catch ex As Exception
                    ddlRecords.SelectedIndex = 0
                    ddlRecords1.SelectedIndex = 0
                End Try
            End If
            ddlRecords.Enabled = chkRecords.Checked
            ddlRecords1.Enabled = chkRecords1.Checked

        Catch ex As Exception
            Response.Write(ex.Message)
        Finally
            strMaxRecordRange = Nothing
            aryMaxRecordRange = Nothing
            I = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Switches to the advanced form and clears the previous results. Binding Nothing empties the
    ''' grid so stale rows from the other form are not shown.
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
    ''' Resets the message, grid and sort controls before searching, so an empty or failed search
    ''' shows no old rows. A ZIP made only of spaces passes the empty test here and is trimmed to ""
    ''' in BindStoreLocator.
    ''' </summary>
    Private Sub btnZipCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZipCode.Click
        lblMessage.Text = ""
        dgStoreLocator.DataSource = Nothing
        dgStoreLocator.DataBind()
        dgStoreLocator.Visible = False
        lblSort.Visible = False
        ddlSort.Visible = False
        If txtZIPCode.Text <> "" Then
            BindStoreLocator()
        Else
            ' MSGZIPCODEEMPTY overrides the built-in text when it is not empty. The same pattern
            ' is used below for MSGRESULTEMPTY and MSGMISSINGPARAM.
            If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("MSGZIPCODEEMPTY"), True) = "" Then
                lblMessage.Text = "Status: ZIP code cannot be empty."
            Else
                lblMessage.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("MSGZIPCODEEMPTY"), True)
            End If
        End If
        dgStoreLocator.Dispose()
        System.GC.Collect()
    End Sub

    ''' <summary>
    ''' Runs the ZIP search. It gathers the radius, the record limit, the user id and the selected
    ''' categories from the basic form, then passes the returned XML to XMLReader.
    ''' </summary>
    Private Sub BindStoreLocator()
        Dim intUserID As Integer = 1
        Dim strCategories As String = ""
        Dim intRecordLimit As Integer
        Dim intMiles As Integer
        Dim strXML As String
        Try

            ' An unticked option sends 0 in place of a value. If a ticked dropdown has no items,
            ' SelectedItem is Nothing and the resulting error is written out by the Catch.
            If chkMiles.Checked = False Then
                intMiles = 0
            Else
                intMiles = ddlMiles.SelectedItem.Value
            End If

            If chkRecords.Checked = False Then
                intRecordLimit = 0
            Else
                intRecordLimit = ddlRecords.SelectedItem.Value
            End If
            ' User id precedence here is 1, then the query uid, then Session WebUserID. Unlike
            ' BindSetting, Session UserID is not consulted.
            If Not Request.QueryString("uid") Is Nothing Then
                intUserID = CInt(Request.QueryString("uid"))
            End If

            If Not Session("WebUserID") Is Nothing Then
                intUserID = CInt(Session("WebUserID"))
            End If

            If pnlCategories.Visible Then
                If chkCategories.Items.Count > 0 Then
                    For I As Integer = 0 To chkCategories.Items.Count - 1
                        If chkCategories.Items(I).Selected Then
                            strCategories += "'" & chkCategories.Items(I).Value.Replace("'", "''") & "',"
                        End If
                    Next
                End If
            End If
            If strCategories <> "" Then strCategories = strCategories.Substring(0, strCategories.Length - 1)
            strXML = StoreLocator.Component.GetStoreLocator(txtZIPCode.Text.Trim, intRecordLimit, intMiles, strCategories, intUserID)
            XMLReader(strXML)
        Catch ex As Exception
            Response.Write(HttpUtility.HtmlEncode(ex.Message))
        Finally
            intRecordLimit = Nothing
            intMiles = Nothing
            strXML = Nothing
            intUserID = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Runs the city/state search. It mirrors BindStoreLocator but reads the advanced form's record
    ''' limit and categories and sends no radius. The overload takes state before city.
    ''' </summary>
    Private Sub BindStoreLocatorAdvance()
        Dim intUserID As Integer = 1
        Dim strCategories As String = ""
        Dim intRecordLimit As Integer
        Dim strXML As String
        Try

            If chkRecords1.Checked = False Then
                intRecordLimit = 0
            Else
                intRecordLimit = ddlRecords1.SelectedItem.Value
            End If
            If Not Request.QueryString("uid") Is Nothing Then
                intUserID = CInt(Request.QueryString("uid"))
            End If

            If Not Session("WebUserID") Is Nothing Then
                intUserID = CInt(Session("WebUserID"))
            End If

            If pnlCategories1.Visible Then
                If chkCategories1.Items.Count > 0 Then
                    For I As Integer = 0 To chkCategories1.Items.Count - 1
                        If chkCategories1.Items(I).Selected Then
                            strCategories += "'" & chkCategories1.Items(I).Value.Replace("'", "''") & "',"
                        End If
                    Next
                End If
            End If
            If strCategories <> "" Then strCategories = strCategories.Substring(0, strCategories.Length - 1)
            strXML = StoreLocator.Component.GetStoreLocator(txtState.Text.Trim, txtCity.Text.Trim, intRecordLimit, strCategories, intUserID)
            XMLReader(strXML)
        Catch ex As Exception
            Response.Write(HttpUtility.HtmlEncode(ex.Message))
        Finally
            intRecordLimit = Nothing
            strXML = Nothing
            intUserID = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Turns the XML result into a DataView and binds it to the grid, or shows the no-result
    ''' message. An empty string and a result with zero rows lead to the same message. XML that
    ''' yields no tables throws on Tables(0), and the exception is rethrown to the calling search
    ''' method, which writes it out.
    ''' </summary>
    Private Sub XMLReader(ByVal strXML As String)
        Dim reader As XmlTextReader = Nothing
        Dim ds As New DataSet
        Dim sr As System.IO.StringReader
        Dim dv As DataView
        Try
            If strXML <> "" Then
                sr = New System.IO.StringReader(strXML)
                reader = New XmlTextReader(sr)
                ds.ReadXml(reader)
                If ds.Tables(0).Rows.Count > 0 Then
                    dgStoreLocator.Visible = True
                    lblSort.Visible = True
                    ddlSort.Visible = True
                    ' Preferred rows come first, then the rows are ordered by the chosen ddlSort
                    ' column. The result table must therefore contain PREFERRED and a column named
                    ' like each sort value, for example ADDRESS1.
                    ds.Tables(0).DefaultView.Sort = "PREFERRED DESC, " & ddlSort.SelectedValue.ToUpper
                    dv = ds.Tables(0).DefaultView
                    dgStoreLocator.DataSource = dv
                Else
                    dgStoreLocator.Visible = False
                    ddlSort.Visible = False
                    lblSort.Visible = False
                    If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("MSGRESULTEMPTY"), True) = "" Then
                        lblMessage.Text = "Status: No store or dealer found."
                    Else
                        lblMessage.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("MSGRESULTEMPTY"), True)
                    End If
                End If
                ' If the grid's current page no longer exists in the new result, for example page
                ' 3 kept from a larger search when only one page is left, DataBind throws. The
                ' retry starts again from page 0.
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
                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("MSGRESULTEMPTY"), True) = "" Then
                    lblMessage.Text = "Status: No store or dealer found."
                Else
                    lblMessage.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("MSGRESULTEMPTY"), True)
                End If
            End If
        Catch ex As Exception
            Throw
        Finally
            sr = Nothing
            reader = Nothing
            If Not ds Is Nothing Then
                ds.Dispose()
            End If
            If Not dv Is Nothing Then
                dv.Dispose()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Needs at least one of city or state, matching the test BindQueryString uses before an
    ''' advanced search.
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
            If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("MSGMISSINGPARAM"), True) = "" Then
                lblMessage.Text = "Status: Please fill in at least one search option."
            Else
                lblMessage.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("MSGMISSINGPARAM"), True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the requested page and then re-runs the search for the visible form, because the grid
    ''' has no data to page until it is rebound.
    ''' </summary>
    Sub dgStoreLocator_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        dgStoreLocator.CurrentPageIndex = e.NewPageIndex
        If pnlAdvance.Visible Then
            BindStoreLocatorAdvance()
        Else
            BindStoreLocator()
        End If
    End Sub

    ''' <summary>
    ''' Formats each grid row from configuration. Header cells get captions and a colour. Data rows
    ''' get their colour, map link and field visibility, with captions and line breaks added. Footer
    ''' and other row types return after the header step.
    ''' </summary>
    Sub Item_Bound(ByVal sender As Object, ByVal e As DataGridItemEventArgs)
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
        Dim strWebSite As String = "Web Site"
        Dim strEmail As String = "Email"
        Dim strTelNo As String = "Tel No"
        Dim strFaxNo As String = "Fax No"
        Dim strMeasurement As String = ""
        Dim strGoogleAddress As String = ""
        Dim imgIMap As Image
        Try
            If dsConfiguration.Tables(0).Rows.Count > 0 Then
                strMeasurement = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("MEASUREMENT"), True)

                If dsConfiguration.Tables(0).Columns.Count > 39 Then
                    strWebSite = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMWEBSITE"), True)
                    strEmail = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMEMAIL"), True)
                    strTelNo = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMTELNO"), True)
                    strFaxNo = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMFAXNO"), True)
                    If strMeasurement = "miles" Then
                        strMeasurement = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMMILES"), True)
                    Else
                        strMeasurement = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("CUSTOMKILOMETERS"), True)
                    End If
                End If

                If e.Item.ItemType = ListItemType.Header Then
                    e.Item.Cells(1).Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("STOREHEADER"), True)
                    e.Item.Cells(2).Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("DISTANCEHEADER"), True)
                    If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("HEADERCOLOR"), True) <> "" Then
                        e.Item.BackColor = Drawing.Color.FromName(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("HEADERCOLOR"), True))
                    End If
                End If
                ' Only data rows have the item labels looked up below. Every other row type leaves
                ' the method here.
                If Not e.Item.ItemType = ListItemType.Item And Not e.Item.ItemType = ListItemType.AlternatingItem Then Exit Sub

                ' Any PREFERRED value other than "0" gets a shifted colour from PreferredColor.
                ' Data rows alternate between ODDCOLOR and EVENCOLOR, and an empty colour leaves
                ' the row's own style in place.
                lblIPreferred = e.Item.FindControl("lblIPreferred")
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
                lblIZipCode = e.Item.FindControl("lblIZipCode")
                lblIName = e.Item.FindControl("lblIName")
                lblIAddress1 = e.Item.FindControl("lblIAddress1")
                lblIAddress2 = e.Item.FindControl("lblIAddress2")
                lblICity = e.Item.FindControl("lblICity")
                lblIState = e.Item.FindControl("lblIState")
                lblICountry = e.Item.FindControl("lblICountry")
                lblITelNo = e.Item.FindControl("lblITelNo")
                lblIFaxNo = e.Item.FindControl("lblIFaxNo")
                lblIEmail = e.Item.FindControl("lblIEmail")
                lblIWebSite = e.Item.FindControl("lblIWebSite")
                lblICustom1 = e.Item.FindControl("lblICustom1")
                lblICustom2 = e.Item.FindControl("lblICustom2")
                lblICustom3 = e.Item.FindControl("lblICustom3")
                lblICustom4 = e.Item.FindControl("lblICustom4")
                lblICustom5 = e.Item.FindControl("lblICustom5")
                lblIDistance = e.Item.FindControl("lblIDistance")
                hplIViewMap = e.Item.FindControl("hplIViewMap")
                imgIMap = e.Item.FindControl("imgIMap")
                ' SHOWMAP must equal 1 to show the map icon and link. NEWPAGE True opens the map
                ' in a new window.
                If CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("SHOWMAP"), False)) = 1 Then
                    imgIMap.Visible = True
                    hplIViewMap.Visible = True
                Else
                    imgIMap.Visible = False
                    hplIViewMap.Visible = False
                End If
                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("NEWPAGE"), False) = True Then
                    hplIViewMap.Target = "_blank"
                Else
                    hplIViewMap.Target = "_self"
                End If
                hplIViewMap.Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MAPTEXT"), True)
                ' ACTIVE picks the map service. 1 builds a single q= query from GOOGLEMAP, 2
                ' builds separate form fields from MAPQUEST, and anything else uses YAHOOMAP.
                ' These URLs are built before "<BR>" is appended to the labels below, so the
                ' markup never enters the query.
                If CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ACTIVE"), False)) = 1 Then
                    If lblIAddress2.Text <> "" Then
                        ' Each non-empty part is URL-encoded and followed by a space. Address1 "1
                        ' Main St", city "Springfield" and ZIP "12345" give q=1+Main+St
                        ' Springfield 12345. Parts left empty are skipped.
                        strGoogleAddress = HttpUtility.UrlEncode(lblIAddress2.Text) & " "
                    End If
                    If lblICity.Text <> "" Then
                        strGoogleAddress += HttpUtility.UrlEncode(lblICity.Text) & " "
                    End If
                    If lblIState.Text <> "" Then
                        strGoogleAddress += HttpUtility.UrlEncode(lblIState.Text) & " "
                    End If
                    If lblIZipCode.Text <> "" Then
                        strGoogleAddress += HttpUtility.UrlEncode(lblIZipCode.Text)
                    End If
                    hplIViewMap.NavigateUrl = "http://" & GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("GOOGLEMAP"), True) & "?q=" & HttpUtility.UrlEncode(lblIAddress1.Text) & " " & strGoogleAddress

                ElseIf CDbl(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ACTIVE"), False)) = 2 Then
                    hplIViewMap.NavigateUrl = "http://" & GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("MAPQUEST"), True) & "?formtype=address&country=" & HttpUtility.UrlEncode(lblICountry.Text) & "&address=" & HttpUtility.UrlEncode(lblIAddress1.Text & " " & lblIAddress2.Text) & "&city=" & HttpUtility.UrlEncode(lblICity.Text) & "&state=" & HttpUtility.UrlEncode(lblIState.Text) & "&zipcode=" & HttpUtility.UrlEncode(lblIZipCode.Text)
                Else
                    hplIViewMap.NavigateUrl = "http://" & GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("YAHOOMAP"), True) & "?addr=" & HttpUtility.UrlEncode(lblIAddress1.Text + " " & lblIAddress2.Text) & "&csz=" & HttpUtility.UrlEncode(lblIZipCode.Text) & "&country=" & HttpUtility.UrlEncode(lblICountry.Text)
                End If

                ' A field is shown only when it has text and its ENABLE flag is not 0. Name,
                ' address lines and country end with a line break, while city, state and ZIP get
                ' none, so they run together on one line.
                If lblIName.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLENAME"), False) = 0 Then
                    lblIName.Visible = False
                Else
                    lblIName.Text &= "<BR>"
                End If

                If lblIAddress1.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEADDRESS1"), False) = 0 Then
                    lblIAddress1.Visible = False
                Else
                    lblIAddress1.Text &= "<BR>"
                End If

                If lblIAddress2.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEADDRESS2"), False) = 0 Then
                    lblIAddress2.Visible = False
                Else
                    lblIAddress2.Text &= "<BR>"
                End If


                If lblICity.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECITY"), False) = 0 Then
                    lblICity.Visible = False
                End If

                If lblIState.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLESTATE"), False) = 0 Then
                    lblIState.Visible = False
                End If

                If lblIZipCode.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEZIPCODE"), False) = 0 Then
                    lblIZipCode.Visible = False
                End If


                If lblICountry.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECOUNTRY"), False) = 0 Then
                    lblICountry.Visible = False
                Else
                    lblICountry.Text &= "<BR>"
                End If

                If lblITelNo.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLETELNO"), False) = 0 Then
                    lblITelNo.Visible = False
                Else
                    ' Phone, fax, e-mail and web site are prefixed with their caption. The
                    ' captions are the English defaults unless the custom columns exist. E-mail
                    ' and web site are wrapped in links.
                    lblITelNo.Text = strTelNo & ": " & lblITelNo.Text & "<BR>"
                End If

                If lblIFaxNo.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEFAXNO"), False) = 0 Then
                    lblIFaxNo.Visible = False
                Else
                    lblIFaxNo.Text = strFaxNo & ": " & lblIFaxNo.Text & "<BR>"
                End If

                If lblIEmail.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEEMAIL"), False) = 0 Then
                    lblIEmail.Visible = False
                Else
                    lblIEmail.Text = strEmail & ": <A href=""mailto:" & lblIEmail.Text & """>" & lblIEmail.Text & "</A><BR>"
                End If

                If lblIWebSite.Text = "" Or GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEWEBSITE"), False) = 0 Then
                    lblIWebSite.Visible = False
                Else
                    lblIWebSite.Text = strWebSite & ": <A href=""" & lblIWebSite.Text & """ target=""_blank"">" & lblIWebSite.Text & "</A><BR>"
                End If

                ' For the five custom fields, the ENABLECUSTOM column holds the caption itself. An
                ' empty caption hides the field, and a non-empty one becomes its prefix.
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

                ' "9999" is treated as the no-distance marker. The basic form shows "- " and the
                ' unit, and the advanced form shows nothing. Any other value gets the unit
                ' appended, so 3.2 with miles becomes "3.2" followed by the CUSTOMMILES caption,
                ' or by "miles" when no custom columns exist.
                If lblIDistance.Text = "9999" Then
                    If pnlBasic.Visible = True Then
                        lblIDistance.Text = "- " & strMeasurement
                    Else
                        lblIDistance.Text = ""
                    End If
                Else
                    lblIDistance.Text = lblIDistance.Text & " " & strMeasurement
                End If
            End If
        Catch ex As Exception
            Response.Write("Item_Bound-" & ex.Message)
        Finally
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
            imgIMap = Nothing
            strWebSite = Nothing
            strEmail = Nothing
            strTelNo = Nothing
            strFaxNo = Nothing
            strMeasurement = Nothing
            strGoogleAddress = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Re-runs the search for the visible form, so the new sort column is applied in XMLReader.
    ''' </summary>
    Private Sub ddlSort_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlSort.SelectedIndexChanged
        If pnlBasic.Visible Then
            BindStoreLocator()
        Else
            BindStoreLocatorAdvance()
        End If
    End Sub

    ''' <summary>
    ''' Disposes the configuration DataSet held by this control and drops both references before the
    ''' base disposal.
    ''' </summary>
    Public Overrides Sub Dispose()
        If Not dsConfiguration Is Nothing Then
            dsConfiguration.Dispose()
        End If
        dsConfiguration = Nothing
        GarreNex = Nothing
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Lowers each character 1–9 and A–F by one step and leaves 0 and all other characters
    ''' unchanged. For example, "#FFCC99" becomes "#EEBB88". The replacements run in ascending order
    ''' so each character moves only once; descending order would cascade F down to 0. Only
    ''' uppercase letters are matched.
    ''' </summary>
    Private Function PreferredColor(ByVal strColor As String) As String
        If strColor <> "" Then
            strColor = strColor.Replace("1", "0").Replace("2", "1").Replace("3", "2").Replace("4", "3").Replace("5", "4").Replace("6", "5").Replace("7", "6").Replace("8", "7").Replace("9", "8").Replace("A", "9").Replace("B", "A").Replace("C", "B").Replace("D", "C").Replace("E", "D").Replace("F", "E")
        End If
        Return strColor
    End Function

    ''' <summary>
    ''' Keeps the radius dropdown enabled only while its checkbox is ticked, the same rule BindMiles
    ''' applies at setup.
    ''' </summary>
    Protected Sub chkMiles_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMiles.CheckedChanged
        ddlMiles.Enabled = chkMiles.Checked
    End Sub

    ''' <summary>
    ''' Applies the same rule as BindRecords to the basic form's record dropdown.
    ''' </summary>
    Protected Sub chkRecords_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkRecords.CheckedChanged
        ddlRecords.Enabled = chkRecords.Checked
    End Sub

    ''' <summary>
    ''' Applies the same rule as BindRecords to the advanced form's record dropdown.
    ''' </summary>
    Protected Sub chkRecords1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkRecords1.CheckedChanged
        ddlRecords1.Enabled = chkRecords1.Checked
    End Sub
End Class
