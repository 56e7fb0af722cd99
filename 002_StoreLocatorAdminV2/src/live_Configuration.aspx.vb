' Runs an admin page that loads the store locator's display settings into a form and saves them
' back, either as an XML file or through GarreNex, depending on the StrConnType setting. On first
' load the country and map lists are filled, BindSetting reads one configuration row into every
' control and builds the radius, max-record and measurement lists, and CheckMap then limits the
' show-map option by country. Later postbacks keep those lists from view state, and the change
' handlers only toggle the visibility of dependent text boxes. Submitting validates, then
' SaveSetting writes every control back. The XML path then rebinds the form through BindSetting,
' while the database path refreshes Session("Configuration").
Imports StoreLocatorAdminV2.Wellatro
Imports System.Web.UI
Imports System.Configuration
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Xml


Partial Class live_Configuration
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Written as the AUTORUNNING/STOREID element by the XML save; the shown code never gives it a
    ''' value.
    ''' </summary>
    Dim strStoreID As String
    ''' <summary>
    ''' Path that BindSetting hands to DataSet.ReadXml when storage is XML. It is read per page
    ''' instance from the StrConnStoreLocatorXML app setting.
    ''' </summary>
    Dim strConnXML As String = ConfigurationManager.AppSettings("StrConnStoreLocatorXML")
    ''' <summary>
    ''' One instance per request. It serves every database read and write here, the DBNull lookups
    ''' on row values and the StoreCategories flag that decides whether the categories option
    ''' exists.
    ''' </summary>
    Dim GarreNex As New Wellatro.GarreNex
    ''' <summary>
    ''' Shared, so it is read once for the type and used by every request. ToLower makes "XML" and
    ''' "xml" equal, and only "xml" selects file storage; any other value selects the GarreNex path.
    ''' The setting must exist, because ToLower on a missing value would fail while the type is
    ''' initialised.
    ''' </summary>
    Private Shared strConnType As String = ConfigurationManager.AppSettings("StrConnType").ToLower()

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Designer hook that runs before Page_Load; InitializeComponent is empty, so nothing is set up
    ''' here.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Every list is filled only on the first request. Postbacks rely on view state to keep the
    ''' items and selections, so refilling them here would duplicate entries.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not Page.IsPostBack Then

            ' This must run before BindSetting, because BindSetting sets
            ' ddlDefaultCountry.SelectedValue and needs the items to be there already.
            BindCountry()
            ' The map items must exist before BindSetting selects the stored ACTIVE value among
            ' them.
            BindActiveMap()
            BindSetting()
            ' Runs after BindSetting so that it sees the stored country, not the first list item.
            CheckMap()
            ' The browser dialog's result is returned from onclick; choosing Cancel returns false
            ' and stops the postback, so btnDefault_Click does not run.
            btnDefault.Attributes.Add("onclick", "return confirm(""Are you sure you want to restore default values?"")")

        End If
    End Sub

    ''' <summary>
    ''' Fills the default-country list from two parallel arrays, where index i pairs a display name
    ''' with its code. For example, i = 12 gives text "UNITED KINGDOM" with value "GB". Index 0
    ''' pairs "UNITED STATES &amp; CANADA" with the empty code, which CheckMap treats like US and
    ''' CA.
    ''' </summary>
    Private Sub BindCountry()

        ' Holds 34 codes, matching the 34 names below. The loop runs over this array's length, so
        ' both arrays must keep the same length and order, or names and codes shift apart or the
        ' loop goes out of range.
        Dim strCode() As String = {"", "AT", "AU", "BE", "CA", "CH", "CZ", "DE", "DK", "ES", "FI", "FR", "GB", _
            "HR", "HU", "IN", "IT", "LK", "LU", "MX", "MY", "NL", "NO", "NZ", "PK", "PL", "PT", "SE", "SI", "SK", _
            "TH", "TR", "US", "ZA"}
        Dim strCountry() As String = {"UNITED STATES & CANADA", "AUSTRIA", "AUSTRALIA", "BELGIUM", "CANADA", "SWITZERLAND", _
            "CZECH REPUBLIC", "GERMANY", "DENMARK", "SPAIN", "FINLAND", "FRANCE", "UNITED KINGDOM", _
            "CROATIA", "HUNGARY", "INDIA", "ITALY", "SRI LANKA", "LUXEMBOURG", "MEXICO", _
            "MALAYSIA", "NETHERLANDS", "NORWAY", "NEW ZEALAND", "PAKISTAN", "POLAND", "PORTUGAL", "SWEDEN", "SLOVENIA", "SLOVAKIA", _
            "THAILAND", "TURKEY", "UNITED STATES", "SOUTH AFRICA"}

        Try
            ' On a page that is not live, the panel is hidden and the method returns before adding
            ' items, so the list stays empty.
            If Application("Live") = "True" Then
                pnlLive.Visible = True
            Else
                pnlLive.Visible = False
                Exit Sub
            End If
            For i As Integer = 0 To strCode.Length - 1
                ' The value is set by finding the item through its text. This works only while
                ' every country name is unique; a repeated name would put both codes on the first
                ' matching item.
                ddlDefaultCountry.Items.Add(strCountry(i))
                ddlDefaultCountry.Items.FindByText(strCountry(i)).Value = strCode(i)
            Next
        Catch ex As Exception
            ' Errors are written into the response stream instead of being thrown, so the page
            ' still renders, with the list possibly left partly filled.
            Response.Write("BindCountry-" & ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Fallback measurement list, used when the configuration table has no custom measurement
    ''' columns. Text and value are equal here, so a stored "miles" or "kilometers" matches through
    ''' SelectedValue.
    ''' </summary>
    Private Sub BindMeasurement()
        Try

            ddlMeasurement.Items.Add("miles")
            ddlMeasurement.Items.Add("kilometers")

        Catch ex As Exception
            Response.Write("BindMeasurement-" & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Builds the standard radius list. The special entries carry numeric values: -2 for a
    ''' system-defined radius with its own text box, -1 for invisible and 0 for no radius. Numeric
    ''' entries use their text as their value.
    ''' </summary>
    Private Sub BindRadius()
        Try

            ' With SystemDefine on, the indexes are 0 system define, 1 invisible, 2 no radius, 3
            ' "5" and 4 "10". Without it, every index moves down by one, so index 3 is "10".
            ' btnDefault_Click and the fallback in BindSetting select by index, so they depend on
            ' this shift.
            If Application("SystemDefine") = True Then
                ddlRadius.Items.Add("System Define Radius")
                ddlRadius.Items.FindByText("System Define Radius").Value = -2
            End If
            ddlRadius.Items.Add("Invisible")
            ddlRadius.Items.FindByText("Invisible").Value = -1
            ddlRadius.Items.Add("No Search Radius")
            ddlRadius.Items.FindByText("No Search Radius").Value = 0
            ddlRadius.Items.Add("5")
            ddlRadius.Items.Add("10")
            ddlRadius.Items.Add("25")
            ddlRadius.Items.Add("50")
            ddlRadius.Items.Add("100")
            ddlRadius.Items.Add("250")

        Catch ex As Exception
            Response.Write(ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Same layout as BindRadius, with the values -2, -1 and 0 before the fixed counts. With
    ''' SystemDefine on, index 3 is "10"; without it, index 3 is "25".
    ''' </summary>
    Private Sub BindMaxRecords()
        Try
            If Application("SystemDefine") = True Then
                ddlMaxRecord.Items.Add("System Define Max Record")
                ddlMaxRecord.Items.FindByText("System Define Max Record").Value = -2
            End If
            ddlMaxRecord.Items.Add("Invisible")
            ddlMaxRecord.Items.FindByText("Invisible").Value = -1
            ddlMaxRecord.Items.Add("No Max Record")
            ddlMaxRecord.Items.FindByText("No Max Record").Value = 0
            ddlMaxRecord.Items.Add("10")
            ddlMaxRecord.Items.Add("25")
            ddlMaxRecord.Items.Add("50")
            ddlMaxRecord.Items.Add("100")
            ddlMaxRecord.Items.Add("250")

        Catch ex As Exception
            Response.Write(ex.Message)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' The values 1, 2 and 3 are what the ACTIVE setting stores. The XML save maps SelectedIndex 0,
    ''' 1 and 2 to those same numbers, so the order of these three items must not change.
    ''' </summary>
    Private Sub BindActiveMap()

        Try

            ddlActiveMap.Items.Add("Google Map")
            ddlActiveMap.Items.FindByText("Google Map").Value = 1
            ddlActiveMap.Items.Add("MapQuest")
            ddlActiveMap.Items.FindByText("MapQuest").Value = 2
            ddlActiveMap.Items.Add("Yahoo! Map")
            ddlActiveMap.Items.FindByText("Yahoo! Map").Value = 3

        Catch ex As Exception
            Response.Write("BindActiveMap-" & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Heading text is the only required field. Messages collect in strTemp, each ending with a
    ''' line break, and are shown in lblMessage. The result is True only when no message was added.
    ''' If an exception occurs, the function falls through without a Return and yields False, so
    ''' nothing is saved.
    ''' </summary>
    Private Function Validation() As Boolean

        Dim strTemp As String = ""

        Try
            If txtHeadingText.Text = "" Then
                strTemp = strTemp & "Heading text cannot be empty." & vbCrLf
            End If
            lblMessage.Text = strTemp
            Return strTemp = ""

        Catch ex As Exception
            Response.Write("Validation-" & ex.Message)
        Finally

            strTemp = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Reads one configuration record and pushes each column into its control. In both modes only
    ''' row 0 of table 0 is used, and nothing happens when that table has no rows. The second DBNull
    ''' argument is True for text columns and False for the 0/1 flags and numeric columns.
    ''' </summary>
    Private Sub BindSetting()

        Dim dts As New DataSet
        Dim Configuration As New Lookup.Configuration
        Dim strDistanceRange, strMaxRecordRange As String
        strDistanceRange = ""
        strMaxRecordRange = ""
        Try

            ' In XML mode the whole file is loaded into the DataSet; otherwise GarreNex returns
            ' the row for the user ID chosen below.
            If strConnType = "xml" Then
                dts.ReadXml(strConnXML)
            Else
                ' A live site reads the row of the logged-in user from Session("WebUserID");
                ' otherwise user 1 is used. SaveSetting and BindConfiguration choose the ID the
                ' same way, so reads and writes reach the same row.
                If Application("Live") = True Then
                    Configuration.UserID = Session("WebUserID")
                Else
                    Configuration.UserID = 1
                End If

                dts = GarreNex.getConfiguration(Configuration)
            End If


            If dts.Tables(0).Rows.Count > 0 Then

                '---Configuration Page---
                txtEmailAddress.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("EMAIL"), True)
                txtName.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("NAME"), True)
                txtHeadingText.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("HEADINGTEXT"), True)
                ' The country is selected only when the list was filled (live) and the session
                ' does not mark an old database; otherwise the list is left alone.
                If Application("Live") = "True" AndAlso Session("OldDatabase") = False Then
                    ddlDefaultCountry.SelectedValue = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("COUNTRYCODE"), True)
                End If
                txtStoreHeader.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("STOREHEADER"), True)
                txtDistanceHeader.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("DISTANCEHEADER"), True)

                ' Each ENABLE flag is a stored 1 or 0, and only 1 ticks the box. Any other value,
                ' including whatever DBNull returns for a null, leaves the box unticked.
                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLEZIPCODE"), False) = 1 Then
                    chkZipCode.Checked = True
                Else
                    chkZipCode.Checked = False
                End If

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLENAME"), False) = 1 Then
                    chkName.Checked = True
                Else
                    chkName.Checked = False
                End If

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLEADDRESS1"), False) = 1 Then
                    chkAddress1.Checked = True
                Else
                    chkAddress1.Checked = False
                End If

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLEADDRESS2"), False) = 1 Then
                    chkAddress2.Checked = True
                Else
                    chkAddress2.Checked = False
                End If

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLECITY"), False) = 1 Then
                    chkCity.Checked = True
                Else
                    chkCity.Checked = False
                End If

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLESTATE"), False) = 1 Then
                    chkState.Checked = True
                Else
                    chkState.Checked = False
                End If

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLECOUNTRY"), False) = 1 Then
                    chkCountry.Checked = True
                Else
                    chkCountry.Checked = False
                End If

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLETELNO"), False) = 1 Then
                    chkTelNo.Checked = True
                Else
                    chkTelNo.Checked = False
                End If

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLEFAXNO"), False) = 1 Then
                    chkFaxNo.Checked = True
                Else
                    chkFaxNo.Checked = False
                End If


                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLEEMAIL"), False) = 1 Then
                    chkEmail.Checked = True
                Else
                    chkEmail.Checked = False
                End If

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLEWEBSITE"), False) = 1 Then
                    chkWebsite.Checked = True
                Else
                    chkWebsite.Checked = False
                End If

                ' For custom fields, the stored text doubles as the on/off flag. A non-empty label
                ' ticks the box and shows the text box with that label, and an empty one hides it.
                ' Since the save stores an empty string for an unticked box, a ticked box with
                ' empty text saves as "" and reloads unticked.
                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLECUSTOM1"), True) = "" Then
                    txtCustom1.Visible = False
                    chkCustom1.Checked = False
                Else
                    chkCustom1.Checked = True
                    txtCustom1.Visible = True
                    txtCustom1.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLECUSTOM1"), True)
                End If

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLECUSTOM2"), True) = "" Then
                    txtCustom2.Visible = False
                    chkCustom2.Checked = False
                Else
                    chkCustom2.Checked = True
                    txtCustom2.Visible = True
                    txtCustom2.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLECUSTOM2"), True)
                End If

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLECUSTOM3"), True) = "" Then
                    txtCustom3.Visible = False
                    chkCustom3.Checked = False
                Else
                    chkCustom3.Checked = True
                    txtCustom3.Visible = True
                    txtCustom3.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLECUSTOM3"), True)
                End If

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLECUSTOM4"), True) = "" Then
                    txtCustom4.Visible = False
                    chkCustom4.Checked = False
                Else
                    chkCustom4.Checked = True
                    txtCustom4.Visible = True
                    txtCustom4.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLECUSTOM4"), True)
                End If

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLECUSTOM5"), True) = "" Then
                    txtCustom5.Visible = False
                    chkCustom5.Checked = False
                Else
                    chkCustom5.Checked = True
                    txtCustom5.Visible = True
                    txtCustom5.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLECUSTOM5"), True)
                End If

                ' The categories panel is shown, and its flag read, only when
                ' GarreNex.StoreCategories is set; otherwise the panel keeps its markup visibility
                ' and the column is not read.
                If GarreNex.StoreCategories Then
                    pnlCategories.Visible = True
                    If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ENABLECATEGORIES"), False) = 1 Then
                        chkCategories.Checked = True
                    Else
                        chkCategories.Checked = False
                    End If
                End If
                '---Mapping Page---
                txtGoogleMap.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("GOOGLEMAP"), True)
                txtMapQuest.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("MAPQUEST"), True)
                txtYahooMap.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("YAHOOMAP"), True)

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("SHOWMAP"), False) = 1 Then
                    chkShowMap.Checked = True

                Else
                    chkShowMap.Checked = False
                End If

                If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("NEWPAGE"), False) = 1 Then
                    chkNewPage.Checked = True

                Else
                    chkNewPage.Checked = False
                End If


                txtMapText.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("MAPTEXT"), True)
                ' SelectedValue must match one of the 1, 2 or 3 values added by BindActiveMap. A
                ' value outside these throws, and the outer Catch then skips every remaining
                ' setting.
                ddlActiveMap.SelectedValue = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ACTIVE"), False)

                '---Miscellaneous---
                txtAdminMax.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ADMINMAXRECORD"), True)
                txtFrontEndMax.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("FRONTENDMAXRECORD"), True)
                txtOddColor.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("ODDCOLOR"), True)
                txtEvenColor.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("EVENCOLOR"), True)
                txtHeaderColor.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("HEADERCOLOR"), True)
                txtLogoLink.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("LOGOLINK"), True)

                ' With more than 39 columns the table carries the custom measurement labels and
                ' range lists, and those build the measurement, radius and max-record lists. With
                ' fewer, the Else branch uses the fixed lists.
                If dts.Tables(0).Columns.Count > 39 Then
                    If GarreNex.DBNull(dts.Tables(0).Rows(0).Item("MEASUREMENT"), True) = "miles" Then
                        ' Shows the custom label for the stored unit. The assignment at the end of
                        ' this method overwrites it with the stored MEASUREMENT value.
                        lblMeasure.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("CUSTOMMILES"), True)
                    Else
                        lblMeasure.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("CUSTOMKILOMETERS"), True)
                    End If
                    ' The custom labels become the item texts, while the values stay "miles" and
                    ' "kilometers", so the stored MEASUREMENT selects correctly whatever the
                    ' labels say. The value is set by finding the item by its text, so the two
                    ' labels must differ.
                    ddlMeasurement.Items.Add(GarreNex.DBNull(dts.Tables(0).Rows(0).Item("CUSTOMMILES"), True))
                    ddlMeasurement.Items.FindByText(GarreNex.DBNull(dts.Tables(0).Rows(0).Item("CUSTOMMILES"), True)).Value = "miles"
                    ddlMeasurement.Items.Add(GarreNex.DBNull(dts.Tables(0).Rows(0).Item("CUSTOMKILOMETERS"), True))
                    ddlMeasurement.Items.FindByText(GarreNex.DBNull(dts.Tables(0).Rows(0).Item("CUSTOMKILOMETERS"), True)).Value = "kilometers"
                    strDistanceRange = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("CUSTOMDISTANCERANGE"), True)
                    ' A non-empty CUSTOMDISTANCERANGE replaces the fixed numeric radii. The same
                    ' special entries are added first, so the -2 handling below still applies.
                    If strDistanceRange <> "" Then

                        If Application("SystemDefine") = True Then
                            ddlRadius.Items.Add("System Define Radius")
                            ddlRadius.Items.FindByText("System Define Radius").Value = -2
                        End If

                        ddlRadius.Items.Add("Invisible")
                        ddlRadius.Items.FindByText("Invisible").Value = -1
                        ddlRadius.Items.Add("No Search Radius")
                        ddlRadius.Items.FindByText("No Search Radius").Value = 0

                        ' Each entry is used as both text and value, untrimmed. "5,10,25" adds 5,
                        ' 10 and 25 after the fixed entries. "5, 10" adds " 10", which a stored
                        ' DEFAULTRADIUS of "10" does not match. An empty range gives the fixed list
                        ' of BindRadius.
                        Dim strSplitDistance() As String = strDistanceRange.Split(",")

                        Dim i As Integer
                        For i = 0 To strSplitDistance.Length - 1
                            ddlRadius.Items.Add(strSplitDistance(i))
                        Next

                    Else
                        ' The fixed list is used when the range column is empty.
                        BindRadius()
                    End If

                    strMaxRecordRange = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("CUSTOMMAXRECORDRANGE"), True)
                    ' Works like the radius range. For example, "20,40" adds "20" and "40" after
                    ' the special entries, and an empty value falls back to BindMaxRecords.
                    If strMaxRecordRange <> "" Then

                        If Application("SystemDefine") = True Then
                            ddlMaxRecord.Items.Add("System Define Max Record")
                            ddlMaxRecord.Items.FindByText("System Define Max Record").Value = -2
                        End If

                        ddlMaxRecord.Items.Add("Invisible")
                        ddlMaxRecord.Items.FindByText("Invisible").Value = -1
                        ddlMaxRecord.Items.Add("No Max Record")
                        ddlMaxRecord.Items.FindByText("No Max Record").Value = 0

                        Dim strMaxRecord() As String = strMaxRecordRange.Split(",")

                        Dim i As Integer
                        For i = 0 To strMaxRecord.Length - 1
                            ddlMaxRecord.Items.Add(strMaxRecord(i))
                        Next

                    Else
                        BindMaxRecords()
                    End If
                Else

                    ' The table has no custom columns, so all three fixed lists are built, and
                    ' their values still line up with the stored MEASUREMENT, DEFAULTRADIUS and
                    ' DEFAULTMAXRECORD.
                    BindMeasurement()
                    BindRadius()
                    BindMaxRecords()

                End If

                ' Selecting a value that is not in the list throws, and the Catch falls back to
                ' index 1. That is "Invisible" when SystemDefine is on and "No Search Radius" when
                ' it is off. With -2 selected, the stored system-defined radius is shown in
                ' txtRadius.
                Try
                    ddlRadius.SelectedValue = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("DEFAULTRADIUS"), True)
                    ' The string value is converted for the numeric comparison, so "-2" matches
                    ' the system-define entry and every other value hides the text box.
                    If (ddlRadius.SelectedItem.Value = -2) Then
                        txtRadius.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("SYSTEMDEFINERADIUS"), True)
                        txtRadius.Visible = True
                    Else
                        txtRadius.Visible = False
                    End If
                Catch ex As Exception
                    ddlRadius.SelectedIndex = 1
                End Try

                ' Same fallback as the radius, using index 1 of the max-record list.
                Try
                    ddlMaxRecord.SelectedValue = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("DEFAULTMAXRECORD"), True)
                    If (ddlMaxRecord.SelectedItem.Value = -2) Then
                        txtMaxRecord.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("SYSTEMDEFINEMAXRECORD"), True)
                        txtMaxRecord.Visible = True
                    Else
                        txtMaxRecord.Visible = False
                    End If

                Catch ex As Exception
                    ddlMaxRecord.SelectedIndex = 1
                End Try
                ' This comes last, so lblMeasure ends up holding the stored MEASUREMENT value
                ' itself. The later SelectedIndexChanged handler sets it to the item's display
                ' text instead.
                lblMeasure.Text = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("MEASUREMENT"), True)
                ddlMeasurement.SelectedValue = GarreNex.DBNull(dts.Tables(0).Rows(0).Item("MEASUREMENT"), True)
            End If


        Catch ex As Exception
            ' Any failure, such as a missing column or an empty table set, stops the binding at
            ' that point; later controls keep their markup defaults, and the message is written
            ' into the response.
            Response.Write("BindSetting-" & ex.Message)
        Finally
            ' Runs on both success and failure. In database mode it disposes the DataSet returned
            ' by GarreNex, because dts was reassigned.
            dts.Dispose()
            Configuration = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is saved unless Validation passes; its message stays in lblMessage.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click

        If Validation() Then SaveSetting()
    End Sub

    ''' <summary>
    ''' Copies every control back into storage. XML mode rewrites the whole file, and any other mode
    ''' fills a Lookup.Configuration and passes it to GarreNex.updateConfiguration. Both branches
    ''' read SelectedItem on the radius, max-record and measurement lists, so those lists must hold
    ''' a selection, which BindSetting's fallbacks provide.
    ''' </summary>
    Private Sub SaveSetting()

        If strConnType = "xml" Then
            ' The file lives under the application's base directory and is created or overwritten
            ' with UTF-8 encoding. Nothing from the old file is kept, so every setting has to be
            ' written again below.
            Dim myXmlTextWriter As New XmlTextWriter(AppDomain.CurrentDomain.BaseDirectory & "StoreLocatorAdmin\XML\XMLConfig.xml", System.Text.Encoding.UTF8)

            Try
                ' Passing True writes standalone="yes" in the XML declaration.
                myXmlTextWriter.WriteStartDocument(True)
                myXmlTextWriter.WriteStartElement("STORELOCATOR")
                ' The CR/LF text nodes written after each element only break the file into lines;
                ' they carry no data.
                myXmlTextWriter.WriteString(vbCrLf)
                'Auto Running
                myXmlTextWriter.WriteStartElement("AUTORUNNING")
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteStartElement("STOREID")
                myXmlTextWriter.WriteString(strStoreID)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                'Setting
                myXmlTextWriter.WriteStartElement("SETTING")
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteStartElement("EMAIL")
                myXmlTextWriter.WriteString(txtEmailAddress.Text)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteStartElement("NAME")
                myXmlTextWriter.WriteString(txtName.Text)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                ' Written as an empty element; no control on this page supplies a website title.
                myXmlTextWriter.WriteStartElement("WEBSITETITLE")
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteStartElement("HEADINGTEXT")
                myXmlTextWriter.WriteString(txtHeadingText.Text)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteStartElement("DEFAULTRADIUS")
                ' The radius and max-record values are the item values, so the special entries are
                ' saved as -2, -1 or 0, and a numeric entry as its number.
                myXmlTextWriter.WriteString(ddlRadius.SelectedItem.Value)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteStartElement("DEFAULTMAXRECORD")
                myXmlTextWriter.WriteString(ddlMaxRecord.SelectedItem.Value)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteElementString("MEASUREMENT", ddlMeasurement.SelectedItem.Value)
                myXmlTextWriter.WriteString(vbCrLf)
                ' Outside a live site, or with an old database, the country list is not used, and
                ' "N/A" is stored in its place.
                myXmlTextWriter.WriteElementString("COUNTRYCODE", If(Application("Live") = "True" AndAlso Session("OldDatabase") = False, ddlDefaultCountry.SelectedItem.Value, "N/A"))
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteElementString("STOREHEADER", txtStoreHeader.Text)
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteElementString("DISTANCEHEADER", txtDistanceHeader.Text)
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                'Field
                myXmlTextWriter.WriteStartElement("FIELD")
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLEZIPCODE")
                ' Each flag is written as "1" or "0", the form BindSetting tests for.
                If chkZipCode.Checked = True Then
                    myXmlTextWriter.WriteString("1")
                Else
                    myXmlTextWriter.WriteString("0")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLENAME")
                If chkName.Checked = True Then
                    myXmlTextWriter.WriteString("1")
                Else
                    myXmlTextWriter.WriteString("0")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLEADDRESS1")
                If chkAddress1.Checked = True Then
                    myXmlTextWriter.WriteString("1")
                Else
                    myXmlTextWriter.WriteString("0")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLEADDRESS2")
                If chkAddress2.Checked = True Then
                    myXmlTextWriter.WriteString("1")
                Else
                    myXmlTextWriter.WriteString("0")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLECITY")
                If chkCity.Checked = True Then
                    myXmlTextWriter.WriteString("1")
                Else
                    myXmlTextWriter.WriteString("0")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLESTATE")
                If chkState.Checked = True Then
                    myXmlTextWriter.WriteString("1")
                Else
                    myXmlTextWriter.WriteString("0")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLECOUNTRY")
                If chkCountry.Checked = True Then
                    myXmlTextWriter.WriteString("1")
                Else
                    myXmlTextWriter.WriteString("0")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLETELNO")
                If chkTelNo.Checked = True Then
                    myXmlTextWriter.WriteString("1")
                Else
                    myXmlTextWriter.WriteString("0")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLEFAXNO")
                If chkFaxNo.Checked = True Then
                    myXmlTextWriter.WriteString("1")
                Else
                    myXmlTextWriter.WriteString("0")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLEEMAIL")
                If chkEmail.Checked = True Then
                    myXmlTextWriter.WriteString("1")
                Else
                    myXmlTextWriter.WriteString("0")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLEWEBSITE")
                If chkWebsite.Checked = True Then
                    myXmlTextWriter.WriteString("1")
                Else
                    myXmlTextWriter.WriteString("0")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLECUSTOM1")
                ' An unticked custom field is saved as an empty element, which BindSetting reads
                ' back as unticked and hidden.
                If chkCustom1.Checked = True Then
                    myXmlTextWriter.WriteString(txtCustom1.Text)
                Else
                    myXmlTextWriter.WriteString("")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLECUSTOM2")
                If chkCustom2.Checked = True Then
                    myXmlTextWriter.WriteString(txtCustom2.Text)
                Else
                    myXmlTextWriter.WriteString("")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLECUSTOM3")
                If chkCustom3.Checked = True Then
                    myXmlTextWriter.WriteString(txtCustom3.Text)
                Else
                    myXmlTextWriter.WriteString("")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLECUSTOM4")
                If chkCustom4.Checked = True Then
                    myXmlTextWriter.WriteString(txtCustom4.Text)
                Else
                    myXmlTextWriter.WriteString("")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ENABLECUSTOM5")
                If chkCustom5.Checked = True Then
                    myXmlTextWriter.WriteString(txtCustom5.Text)
                Else
                    myXmlTextWriter.WriteString("")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                'Mapping
                myXmlTextWriter.WriteStartElement("MAPPING")
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteStartElement("MAPQUEST")
                myXmlTextWriter.WriteString(txtMapQuest.Text)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteStartElement("YAHOOMAP")
                myXmlTextWriter.WriteString(txtYahooMap.Text)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteStartElement("GOOGLEMAP")
                myXmlTextWriter.WriteString(txtGoogleMap.Text)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("SHOWMAP")
                If chkShowMap.Checked = True Then
                    myXmlTextWriter.WriteString("1")
                Else
                    myXmlTextWriter.WriteString("0")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("NEWPAGE")
                If chkNewPage.Checked = True Then
                    myXmlTextWriter.WriteString("1")
                Else
                    myXmlTextWriter.WriteString("0")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("MAPTEXT")
                myXmlTextWriter.WriteString(txtMapText.Text)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                myXmlTextWriter.WriteStartElement("ACTIVE")
                ' The index is mapped to 1, 2 or 3 instead of reading the item value. Any index
                ' from 2 up yields 3, which matches BindActiveMap's order.
                If ddlActiveMap.SelectedIndex = 0 Then
                    myXmlTextWriter.WriteString("1")
                ElseIf ddlActiveMap.SelectedIndex = 1 Then
                    myXmlTextWriter.WriteString("2")
                Else
                    myXmlTextWriter.WriteString("3")
                End If
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                'Miscellaneous
                myXmlTextWriter.WriteStartElement("MISCELLANEOUS")
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteStartElement("ADMINMAXRECORD")
                myXmlTextWriter.WriteString(txtAdminMax.Text)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteStartElement("FRONTENDMAXRECORD")
                myXmlTextWriter.WriteString(txtFrontEndMax.Text)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteStartElement("ODDCOLOR")
                myXmlTextWriter.WriteString(txtOddColor.Text)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteStartElement("EVENCOLOR")
                myXmlTextWriter.WriteString(txtEvenColor.Text)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteElementString("HEADERCOLOR", txtHeaderColor.Text)
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteElementString("LOGOLINK", txtLogoLink.Text)
                myXmlTextWriter.WriteString(vbCrLf)
                myXmlTextWriter.WriteEndElement()
                myXmlTextWriter.WriteString(vbCrLf)

                ' Closes every element still open, so the root STORELOCATOR element is ended here.
                myXmlTextWriter.WriteEndDocument()

            Catch ex As Exception
                ' A failure part way leaves the file as far as it was written, and the message
                ' goes into the response.
                Response.Write("SaveSetting-" & ex.Message)
            Finally
                myXmlTextWriter.Close()
                myXmlTextWriter = Nothing
                ' Re-binding runs in Finally, so the form is reloaded from the file even when
                ' writing failed. The lists kept from view state are emptied first, as BindSetting
                ' fills them again.
                ddlMeasurement.Items.Clear()
                ddlRadius.Items.Clear()
                ddlMaxRecord.Items.Clear()
                BindSetting()
            End Try
        Else
            '------------------SQL Lighten------------'
            Dim Configuration As New Lookup.Configuration
            ' Holds the status from updateConfiguration, where 1 means the update succeeded.
            Dim intResult As Integer
            Try
                Configuration.Email = txtEmailAddress.Text
                Configuration.Name = txtName.Text
                Configuration.HeadingText = txtHeadingText.Text
                ' The item value is stored, so the special entries become -2, -1 or 0.
                Configuration.DefaultRadius = ddlRadius.SelectedItem.Value
                ' The system-defined value is set only when the box holds non-blank text.
                ' ddlRadius_SelectedIndexChanged clears the box whenever -2 is not selected, so a
                ' stale value is not sent.
                If txtRadius.Text.Trim <> "" Then
                    Configuration.SystemDefineRadius = txtRadius.Text.Trim
                End If
                Configuration.DefaultMaxRecord = ddlMaxRecord.SelectedItem.Value
                If txtMaxRecord.Text.Trim <> "" Then
                    Configuration.SystemDefineMaxRecord = txtMaxRecord.Text.Trim
                End If
                Configuration.Measurement = ddlMeasurement.SelectedItem.Value
                ' Starts as "N/A" and is replaced only for a live page with a new database, as in
                ' the XML branch.
                Configuration.CountryCode = "N/A"
                If Application("Live") = "True" AndAlso Session("OldDatabase") = False Then
                    Configuration.CountryCode = ddlDefaultCountry.SelectedItem.Value
                End If
                Configuration.StoreHeader = txtStoreHeader.Text
                Configuration.DistanceHeader = txtDistanceHeader.Text
                If chkZipCode.Checked = True Then
                    Configuration.EnableZipCode = 1
                Else
                    Configuration.EnableZipCode = 0
                End If

                If chkName.Checked = True Then
                    Configuration.EnableName = 1
                Else
                    Configuration.EnableName = 0
                End If

                If chkAddress1.Checked = True Then
                    Configuration.EnableAddress1 = 1
                Else
                    Configuration.EnableAddress1 = 0
                End If

                If chkAddress2.Checked = True Then
                    Configuration.EnableAddress2 = 1
                Else
                    Configuration.EnableAddress2 = 0
                End If

                If chkCity.Checked = True Then
                    Configuration.EnableCity = 1
                Else
                    Configuration.EnableCity = 0
                End If

                If chkState.Checked = True Then
                    Configuration.EnableState = 1
                Else
                    Configuration.EnableState = 0
                End If

                If chkCountry.Checked = True Then
                    Configuration.EnableCountry = 1
                Else
                    Configuration.EnableCountry = 0
                End If

                If chkTelNo.Checked = True Then
                    Configuration.EnableTelNo = 1
                Else
                    Configuration.EnableTelNo = 0
                End If

                If chkFaxNo.Checked = True Then
                    Configuration.EnableFaxNo = 1
                Else
                    Configuration.EnableFaxNo = 0
                End If

                If chkEmail.Checked = True Then
                    Configuration.EnableEmail = 1
                Else
                    Configuration.EnableEmail = 0
                End If

                If chkWebsite.Checked = True Then
                    Configuration.EnableWebSite = 1
                Else
                    Configuration.EnableWebSite = 0
                End If

                ' A ticked custom field sends its label, and an unticked one sends an empty
                ' string, the form BindSetting reads back.
                If chkCustom1.Checked = True Then
                    Configuration.EnableCustom1 = txtCustom1.Text
                Else
                    Configuration.EnableCustom1 = ""
                End If

                If chkCustom2.Checked = True Then
                    Configuration.EnableCustom2 = txtCustom2.Text
                Else
                    Configuration.EnableCustom2 = ""
                End If

                If chkCustom3.Checked = True Then
                    Configuration.EnableCustom3 = txtCustom3.Text
                Else
                    Configuration.EnableCustom3 = ""
                End If

                If chkCustom4.Checked = True Then
                    Configuration.EnableCustom4 = txtCustom4.Text
                Else
                    Configuration.EnableCustom4 = ""
                End If

                If chkCustom5.Checked = True Then
                    Configuration.EnableCustom5 = txtCustom5.Text
                Else
                    Configuration.EnableCustom5 = ""
                End If
                ' EnableCategories is set only when categories are enabled; otherwise the property
                ' is left as the new object has it.
                If GarreNex.StoreCategories Then
                    If chkCategories.Checked = True Then
                        Configuration.EnableCategories = 1
                    Else
                        Configuration.EnableCategories = 0
                    End If
                End If

                'Mapping 
                Configuration.GoogleMap = txtGoogleMap.Text
                Configuration.MapQuest = txtMapQuest.Text
                Configuration.YahooMap = txtYahooMap.Text

                If chkShowMap.Checked = True Then
                    Configuration.ShowMap = 1
                Else
                    Configuration.ShowMap = 0
                End If

                If chkNewPage.Checked = True Then
                    Configuration.NewPage = 1
                Else
                    Configuration.NewPage = 0
                End If

                Configuration.MapText = txtMapText.Text
                ' Unlike the XML branch, this uses the item value directly; both give 1, 2 or 3.
                Configuration.Active = ddlActiveMap.SelectedItem.Value

                Configuration.AdminMaxRecord = txtAdminMax.Text
                Configuration.FrontEndMaxRecord = txtFrontEndMax.Text
                Configuration.OddColor = txtOddColor.Text
                Configuration.EvenColor = txtEvenColor.Text
                Configuration.HeaderColor = txtHeaderColor.Text
                Configuration.LogoLink = txtLogoLink.Text

                ' Uses the same user choice as BindSetting, so the row that was loaded is the row
                ' updated.
                If Application("Live") = True Then
                    Configuration.UserID = Session("WebUserID")
                Else
                    Configuration.UserID = 1
                End If

                intResult = GarreNex.updateConfiguration(Configuration)

                ' On success the session copy of the configuration is reloaded. The form itself is
                ' not rebound, so it keeps showing the values just entered.
                If intResult = 1 Then
                    lblMessage.Text = "<font color=""black"">Status: New information updated.</font>"
                    BindConfiguration()
                Else
                    lblMessage.Text = "Status: Failed to update configuration. Please try again."
                End If


            Catch ex As Exception
                Response.Write("SaveSetting-" & ex.Message)
            Finally
                Configuration = Nothing
                intResult = Nothing

            End Try
        End If

    End Sub

    ''' <summary>
    ''' These five handlers only show or hide the label box of their custom field; the text is kept,
    ''' and SaveSetting decides from the checkbox alone.
    ''' </summary>
    Private Sub chkCustom1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustom1.CheckedChanged
        If chkCustom1.Checked = True Then
            txtCustom1.Visible = True
        Else
            txtCustom1.Visible = False
        End If
    End Sub

    Private Sub chkCustom2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustom2.CheckedChanged
        If chkCustom2.Checked = True Then
            txtCustom2.Visible = True
        Else
            txtCustom2.Visible = False
        End If
    End Sub

    Private Sub chkCustom3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustom3.CheckedChanged
        If chkCustom3.Checked = True Then
            txtCustom3.Visible = True
        Else
            txtCustom3.Visible = False
        End If
    End Sub

    Private Sub chkCustom4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustom4.CheckedChanged
        If chkCustom4.Checked = True Then
            txtCustom4.Visible = True
        Else
            txtCustom4.Visible = False
        End If
    End Sub

    Private Sub chkCustom5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustom5.CheckedChanged
        If chkCustom5.Checked = True Then
            txtCustom5.Visible = True
        Else
            txtCustom5.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the selected item's text, which is the custom unit label when the table supplied one.
    ''' </summary>
    Private Sub ddlMeasurement_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlMeasurement.SelectedIndexChanged
        lblMeasure.Text = ddlMeasurement.SelectedItem.Text
    End Sub

    Private Sub ddlDefaultCountry_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlDefaultCountry.SelectedIndexChanged
        CheckMap()
    End Sub
    ''' <summary>
    ''' On a live site the show-map option stays available only for the blank "UNITED STATES &amp;
    ''' CANADA" entry, US and CA. For any other country it is unticked and disabled, so the next
    ''' save stores 0. Off live sites nothing changes.
    ''' </summary>
    Private Sub CheckMap()
        If Application("Live") = True Then
            ' Or evaluates all three tests; each needs a selected item, which a filled list
            ' provides.
            If ddlDefaultCountry.SelectedItem.Value = "" Or ddlDefaultCountry.SelectedItem.Value = "US" Or ddlDefaultCountry.SelectedItem.Value = "CA" Then
                chkShowMap.Enabled = True
            Else
                chkShowMap.Checked = False
                chkShowMap.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads the configuration for the current user and stores the DataSet in
    ''' Session("Configuration"), but only when it has at least one row. A failed or empty read
    ''' leaves the previous session copy in place.
    ''' </summary>
    Private Sub BindConfiguration()

        Dim dts As New DataSet
        Dim Configuration As New Lookup.Configuration

        Try
            If Application("Live") = True Then
                Configuration.UserID = Session("WebUserID")
            Else
                Configuration.UserID = 1
            End If

            dts = GarreNex.getConfiguration(Configuration)

            If dts.Tables(0).Rows.Count > 0 Then
                ' The session keeps a reference to this DataSet, although Finally then disposes
                ' it.
                Session("Configuration") = dts
            End If

        Catch ex As Exception
            Response.Write("BindConfiguration-" & ex.Message)
        Finally
            dts.Dispose()
            Configuration = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Resets the controls to built-in defaults without saving; Submit must still be clicked to
    ''' store them. The logo link is not reset.
    ''' </summary>
    Protected Sub btnDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        txtHeadingText.Text = "Store Locator"
        ' Index 3 depends on how the list was built. In the fixed list it is "5" with SystemDefine
        ' and "10" without, and a custom range gives a different entry. Too short a list throws.
        ddlRadius.SelectedIndex = 3
        txtRadius.Visible = False
        ' In the fixed max-record list, index 3 is "10" with SystemDefine and "25" without.
        ddlMaxRecord.SelectedIndex = 3
        txtMaxRecord.Visible = False
        ddlMeasurement.SelectedIndex = 0
        ' Visible reads False while the parent pnlLive is hidden, so a page that is not live skips
        ' its unfilled list. Index 0 is the "UNITED STATES & CANADA" entry with the empty code.
        If ddlDefaultCountry.Visible = True Then
            ddlDefaultCountry.SelectedIndex = 0
        End If
        txtStoreHeader.Text = "Store"
        txtDistanceHeader.Text = "Distance"
        chkZipCode.Checked = True
        chkName.Checked = True
        chkAddress1.Checked = True
        chkAddress2.Checked = True
        chkCity.Checked = True
        chkState.Checked = True
        chkCountry.Checked = True
        chkTelNo.Checked = True
        chkFaxNo.Checked = True
        chkEmail.Checked = True
        chkWebsite.Checked = True
        chkCustom1.Checked = False
        chkCustom2.Checked = False
        chkCustom3.Checked = False
        chkCustom4.Checked = False
        chkCustom5.Checked = False
        txtGoogleMap.Text = "map.google.com/"
        txtMapQuest.Text = "www.mapquest.com/maps/map.adp"
        txtYahooMap.Text = "maps.yahoo.com/maps_result"
        chkShowMap.Checked = True
        chkNewPage.Checked = True
        txtMapText.Text = "Show Map"
        ddlActiveMap.SelectedIndex = 0
        txtAdminMax.Text = "50"
        txtFrontEndMax.Text = "50"
        txtOddColor.Text = "#F2FAFA"
        txtEvenColor.Text = "#F2FAFA"
        txtHeaderColor.Text = "#C1DAD7"

        ' The custom boxes are hidden to match the unticked checkboxes, because setting Checked in
        ' code does not raise CheckedChanged.
        txtCustom1.Visible = False
        txtCustom2.Visible = False
        txtCustom3.Visible = False
        txtCustom4.Visible = False
        txtCustom5.Visible = False
        lblMeasure.Text = "Miles"
        ' Categories exist only when GarreNex.StoreCategories is set, so the checkbox is reset
        ' only then.
        If GarreNex.StoreCategories = True Then
            chkCategories.Checked = False

        End If
    End Sub

    ''' <summary>
    ''' Only the -2 entry shows the system-defined box. Any other choice hides it and empties it, so
    ''' SaveSetting's trimmed test then skips SystemDefineRadius.
    ''' </summary>
    Protected Sub ddlRadius_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlRadius.SelectedIndexChanged
        If (ddlRadius.SelectedItem.Value = -2) Then
            txtRadius.Visible = True
        Else
            txtRadius.Visible = False
            txtRadius.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the radius handler. Emptying txtMaxRecord keeps SaveSetting from sending a
    ''' system-defined max record unless -2 is selected.
    ''' </summary>
    Protected Sub ddlMaxRecord_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlMaxRecord.SelectedIndexChanged
        If (ddlMaxRecord.SelectedItem.Value = -2) Then
            txtMaxRecord.Visible = True
        Else
            txtMaxRecord.Visible = False
            txtMaxRecord.Text = ""
        End If
    End Sub
End Class
