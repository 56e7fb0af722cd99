' Lets a store locator user edit the captions and messages shown on the search page, along with
' the lists of distance and record-count choices. On first load, BindConfiguration fetches the
' user's configuration DataSet through GarreNex and caches it in Session under "Configuration",
' and BindKeyword copies its first row into the text boxes. Save runs CheckKeyword, which rejects
' blank required fields and normalizes the two range lists; SaveKeyword then sends the values to
' GarreNex.updateKeyword and refreshes the Session cache on success. The Default button only
' refills the boxes, so nothing is stored until Save is pressed. Errors in each step are written
' to the response, prefixed with the method name.
Imports System.Data.SqlClient

Public Class keyword
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Helper instance used for null conversion and for the getConfiguration and updateKeyword
    ''' calls; the StoreCategories switch is read on the type rather than on this instance.
    ''' </summary>
    Private GarreNex As New Wellatro.GarreNex

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Page Load"

    ''' <summary>
    ''' Fills the form only on the first request. On postbacks the boxes already carry what the user
    ''' typed, and rebinding would overwrite those edits before the click handlers read them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.Page.IsPostBack = False Then
            If Wellatro.GarreNex.StoreCategories = True Then
                ' With the categories option on, the page shows a different preview image.
                imgSearch.Src = "images\screenshot1.jpg"
            End If
            BindKeyword()

            ' The browser asks for confirmation before posting back; answering Cancel makes the
            ' handler return false, so btnDefault_Click never runs.
            btnDefault.Attributes.Add("onclick", "return confirm(""Are you sure you want to restore default values?"")")
        End If
    End Sub

#End Region

#Region "Bind Keyword"

    ''' <summary>
    ''' Copies the cached configuration into the form. Only the first row of the first table is
    ''' read, and no box is changed when that table has no rows.
    ''' </summary>
    Private Sub BindKeyword()
        Dim ds As New DataSet
        Dim config As New Wellatro.Lookup.Configuration
        Dim strDistanceRange As String = ""
        Dim strMaxRecordRange As String = ""

        Try
            config.UserID = CType(Session.Item("UserID"), Integer)
            ' A session that has not cached the configuration yet, or has expired, reads it first.
            If Session.Item("Configuration") Is Nothing Then BindConfiguration()
            ' When BindConfiguration found no rows it leaves the Session entry unset, so the cast
            ' gives Nothing and reading Tables is handled by the Catch below.
            ds = CType(Session.Item("Configuration"), DataSet)

            If ds.Tables(0).Rows.Count > 0 Then
                ' Each database value goes through GarreNex.DBNull before reaching a text box.
                txtZIPCode.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMZIPCODE"), True)
                txtDistance.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMDISTANCE"), True)
                txtMaxRecord.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMMAXRECORD"), True)
                txtGo.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMGO"), True)
                txtAdvanceSearch.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMADVANCESEARCH"), True)
                txtCity.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMCITY"), True)
                txtState.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMSTATE"), True)
                txtBasicSearch.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMBASICSEARCH"), True)
                txtWebsite.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMWEBSITE"), True)
                txtEmail.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMEMAIL"), True)
                txtTelNo.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMTELNO"), True)
                txtFaxNo.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMFAXNO"), True)
                txtSortBy.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMSORTBY"), True)
                txtSortDistance.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMSORTDISTANCE"), True)
                txtSortName.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMSORTNAME"), True)
                txtSortAddress.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMSORTADDRESS"), True)
                txtSortCity.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMSORTCITY"), True)
                txtSortState.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMSORTSTATE"), True)
                txtSortCountry.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMSORTCOUNTRY"), True)
                txtMiles.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMMILES"), True)
                txtKilometers.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMKILOMETERS"), True)
                txtWebsite.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMWEBSITE"), True)
                txtEmail.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMEMAIL"), True)
                txtTelNo.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMTELNO"), True)
                txtFaxNo.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMFAXNO"), True)

                ' The two range columns are stored comma-separated while the form shows one value
                ' per line, e.g. "5,10,25" becomes three lines: 5, 10 and 25.
                strDistanceRange = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMDISTANCERANGE"), True)
                strMaxRecordRange = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMMAXRECORDRANGE"), True)

                If strDistanceRange <> "" Then
                    txtDistanceRange.Text = strDistanceRange.Replace(",", vbCrLf)
                End If
                If strMaxRecordRange <> "" Then
                    txtMaxRecordRange.Text = strMaxRecordRange.Replace(",", vbCrLf)
                End If

                ' The categories panel and its caption appear only when the StoreCategories option
                ' is on, matching the check in CheckKeyword and the write in SaveKeyword.
                If Wellatro.GarreNex.StoreCategories = True Then
                    pnlCategories.Visible = True
                    txtCustomCategories.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CUSTOMCATEGORIES"), True)
                Else
                    pnlCategories.Visible = False
                End If

                txtMsgZIPCodeEmpty.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("MSGZIPCODEEMPTY"), True)
                txtMsgResultEmpty.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("MSGRESULTEMPTY"), True)
                txtMsgMissingParam.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("MSGMISSINGPARAM"), True)

            End If
        Catch ex As Exception
            ' Failures are reported inline in the page output rather than in lblMessage.
            Response.Write("BindKeyword-" & ex.Message)
        Finally
            If ds IsNot Nothing Then ds.Dispose()
            config = Nothing
            strDistanceRange = Nothing
            strMaxRecordRange = Nothing
        End Try

    End Sub

#End Region

#Region "Save Keyword"
    ''' <summary>
    ''' Saving is skipped whenever validation returns False, including when CheckKeyword hit an
    ''' exception.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If CheckKeyword() = False Then
            Return
        End If

        SaveKeyword()
    End Sub

    ''' <summary>
    ''' Returns True only when every required box is filled and both range lists contain digits
    ''' only. Validation failures set lblMessage, while exceptions are written to the response and
    ''' leave the function returning its default False. The Advanced Search, Basic Search and Sort
    ''' Address captions may be blank. As a side effect, both range boxes are rewritten sorted with
    ''' one number per line, even if a later check fails.
    ''' </summary>
    Private Function CheckKeyword() As Boolean
        Dim strRangeDistance As String = ""
        Dim arrToken() As String = Nothing
        Dim arrTemp() As Integer = Nothing
        Dim strMaxRecordRange As String = ""
        Dim aMaxRecordRange() As String = Nothing
        Dim aMaxRecordRangeTemp() As Integer = Nothing
        Dim regex As System.Text.RegularExpressions.Match
        Dim i As Integer, j As Integer

        Try
            ' Each blank required field jumps to the shared empty_field label, which sets the
            ' message and returns False.
            If txtZIPCode.Text = "" Then
                GoTo empty_field
            End If
            If txtDistance.Text = "" Then
                GoTo empty_field
            End If
            If txtMaxRecord.Text = "" Then
                GoTo empty_field
            End If
            If txtGo.Text = "" Then
                GoTo empty_field
            End If
            If txtCity.Text = "" Then
                GoTo empty_field
            End If
            If txtState.Text = "" Then
                GoTo empty_field
            End If
            If txtSortBy.Text = "" Then
                GoTo empty_field
            End If
            If txtSortDistance.Text = "" Then
                GoTo empty_field
            End If
            If txtSortName.Text = "" Then
                GoTo empty_field
            End If
            If txtSortCity.Text = "" Then
                GoTo empty_field
            End If
            If txtSortState.Text = "" Then
                GoTo empty_field
            End If
            If txtSortCountry.Text = "" Then
                GoTo empty_field
            End If
            If txtMiles.Text = "" Then
                GoTo empty_field
            End If
            If txtKilometers.Text = "" Then
                GoTo empty_field
            End If
            If txtWebsite.Text = "" Then
                GoTo empty_field
            End If
            If txtTelNo.Text = "" Then
                GoTo empty_field
            End If
            If txtFaxNo.Text = "" Then
                GoTo empty_field
            End If
            If txtEmail.Text = "" Then
                GoTo empty_field
            End If
            ' Trim also strips line breaks, so a box holding only blank lines counts as empty;
            ' past this point the list contains at least one digit.
            If txtDistanceRange.Text.Trim() = "" Then
                GoTo empty_field
            End If

            ' Line breaks and spaces are removed only for this test, so the pattern accepts digits
            ' alone; a minus sign, decimal point, tab or letter fails. The pattern would also
            ' match an empty string, which the check above has already excluded.
            regex = System.Text.RegularExpressions.Regex.Match(txtDistanceRange.Text.Replace(vbCrLf, "").Replace(" ", ""), "^[0-9]*$")
            If Not regex.Success Then
                lblMessage.Text = "<font color=""red"">Please fill in Range of distances as numeric.</font>"
                regex = Nothing
                Return False
            End If

            ' Turns the lines into a comma list, e.g. "50", "5", a blank line and "25" become
            ' "50,5,,25", which splits into 50, 5, an empty token and 25.
            strRangeDistance = txtDistanceRange.Text
            strRangeDistance = strRangeDistance.Replace(vbCrLf, ",")
            strRangeDistance = strRangeDistance.Replace(" ", "")
            arrToken = strRangeDistance.Split(",")
            If arrToken.Length > 0 Then
                i = 0
                For j = 0 To arrToken.Length - 1
                    ' Empty tokens from blank lines are skipped; i counts the kept values and the
                    ' array grows by one for each.
                    If arrToken(j) <> " " And arrToken(j) <> "" Then
                        ReDim Preserve arrTemp(i)
                        ' A digit string too large for Int32 throws here, which the Catch turns
                        ' into a False result.
                        arrTemp(i) = Int32.Parse(arrToken(j))
                        i += 1
                    End If
                Next
                ' Sorting is numeric, so the example gives 5, 25, 50, and 100 would sort after 25
                ' rather than before it. Leading zeros are dropped by the parse, e.g. 05 becomes
                ' 5. Because at least one digit exists, arrTemp is never Nothing here.
                System.Array.Sort(arrTemp)

                strRangeDistance = ""
                For j = 0 To arrTemp.Length - 1
                    strRangeDistance += arrTemp(j) & ","
                Next
                ' Drops the trailing comma before turning the list back into lines.
                strRangeDistance = strRangeDistance.Substring(0, strRangeDistance.Length - 1)
                strRangeDistance = strRangeDistance.Replace(",", vbCrLf)

                txtDistanceRange.Text = strRangeDistance
            End If

            If txtMaxRecordRange.Text.Trim() = "" Then
                GoTo empty_field
            End If

            ' Unlike the distance list, spaces are removed from the box itself before the pattern
            ' test.
            txtMaxRecordRange.Text = txtMaxRecordRange.Text.Replace(" ", "")


            regex = System.Text.RegularExpressions.Regex.Match(txtMaxRecordRange.Text.Replace(vbCrLf, ""), "^[0-9]*$")
            If Not regex.Success Then
                lblMessage.Text = "<font color=""red"">Please fill in Range of number of records as numeric.</font>"
                regex = Nothing
                Return False
            End If

            ' Same normalization as the distance list: split, drop blanks, parse, sort numerically
            ' and write back one value per line.
            strMaxRecordRange = txtMaxRecordRange.Text
            strMaxRecordRange = strMaxRecordRange.Replace(vbCrLf, ",")
            strMaxRecordRange = strMaxRecordRange.Replace(" ", "")
            aMaxRecordRange = strMaxRecordRange.Split(",")

            If aMaxRecordRange.Length > 0 Then
                i = 0
                For j = 0 To aMaxRecordRange.Length - 1
                    If aMaxRecordRange(j) <> " " And aMaxRecordRange(j) <> "" Then
                        ReDim Preserve aMaxRecordRangeTemp(i)
                        aMaxRecordRangeTemp(i) = Int32.Parse(aMaxRecordRange(j))
                        i += 1
                    End If
                Next
                System.Array.Sort(aMaxRecordRangeTemp)

                strMaxRecordRange = ""
                For j = 0 To aMaxRecordRangeTemp.Length - 1
                    strMaxRecordRange += aMaxRecordRangeTemp(j) & ","
                Next
                strMaxRecordRange = strMaxRecordRange.Substring(0, strMaxRecordRange.Length - 1)
                strMaxRecordRange = strMaxRecordRange.Replace(",", vbCrLf)

                txtMaxRecordRange.Text = strMaxRecordRange
            End If
            regex = Nothing

            ' The message and category boxes are checked after the ranges, so the range boxes are
            ' already normalized when this returns False.
            If txtMsgZIPCodeEmpty.Text = "" Then
                GoTo empty_field
            End If
            If txtMsgResultEmpty.Text = "" Then
                GoTo empty_field
            End If
            If txtMsgMissingParam.Text = "" Then
                GoTo empty_field
            End If
            If Wellatro.GarreNex.StoreCategories = True Then
                If txtCustomCategories.Text = "" Then
                    GoTo empty_field
                End If
            End If

            Return True

' Reached only through GoTo from the blank-field checks.
empty_field:
            lblMessage.Text = "<font color=""red"">Please fill in all the fields.</font>"
            Return False
        Catch ex As Exception
            Response.Write("CheckKeyword-" & ex.Message)
        Finally
            regex = Nothing
            strRangeDistance = Nothing
            arrToken = Nothing
            arrTemp = Nothing
            strMaxRecordRange = Nothing
            aMaxRecordRange = Nothing
            aMaxRecordRangeTemp = Nothing
            j = 0
            i = 0
        End Try
    End Function

    ''' <summary>
    ''' Copies every box into a Configuration object and stores it through GarreNex.updateKeyword.
    ''' It relies on CheckKeyword having run, so both range boxes hold sorted numbers one per line.
    ''' </summary>
    Private Sub SaveKeyword()
        Dim config As New Wellatro.Lookup.Configuration
        Dim returnValue As Integer

        Try
            config.CustomZIPCode = txtZIPCode.Text
            config.CustomDistance = txtDistance.Text
            config.CustomMaxRecord = txtMaxRecord.Text
            config.CustomGo = txtGo.Text
            config.CustomAdvanceSearch = txtAdvanceSearch.Text
            config.CustomBasicSearch = txtBasicSearch.Text
            config.CustomCity = txtCity.Text
            config.CustomState = txtState.Text
            config.CustomWebSite = txtWebsite.Text
            config.CustomEmail = txtEmail.Text
            config.CustomTelNo = txtTelNo.Text
            config.CustomFaxNo = txtFaxNo.Text
            config.CustomSortBy = txtSortBy.Text
            config.CustomSortName = txtSortName.Text
            config.CustomSortDistance = txtSortDistance.Text
            config.CustomSortAddress = txtSortAddress.Text
            config.CustomSortCity = txtSortCity.Text
            config.CustomSortState = txtSortState.Text
            config.CustomSortCountry = txtSortCountry.Text
            config.CustomMiles = txtMiles.Text
            config.CustomKilometers = txtKilometers.Text
            ' The line-per-value form is joined back into the comma-separated form that
            ' BindKeyword splits when loading.
            config.CustomDistanceRange = txtDistanceRange.Text.Replace(vbCrLf, ",")
            config.CustomMaxRecordRange = txtMaxRecordRange.Text.Replace(vbCrLf, ",")

            ' CustomCategories is assigned only with the categories option on; otherwise it is
            ' left unassigned on the object.
            If Wellatro.GarreNex.StoreCategories = True Then
                config.CustomCategories = txtCustomCategories.Text.Trim
            End If

            config.MsgZIPCodeEmpty = txtMsgZIPCodeEmpty.Text.Trim
            config.MsgResultEmpty = txtMsgResultEmpty.Text.Trim
            config.MsgMissingParam = txtMsgMissingParam.Text.Trim
            ' The live site takes the user from Session WebUserID; otherwise user 1 is used. This
            ' is the same choice BindConfiguration makes, so the saved row is the one reloaded.
            If Application.Item("Live") = True Then
                config.UserID = CType(Session.Item("WebUserID"), Integer)
            Else
                config.UserID = 1
            End If


            returnValue = CType(GarreNex.updateKeyword(config), Integer)

            ' A return of 1 means success; the Session cache is then refetched so later loads of
            ' the form show the saved values instead of the old copy.
            If returnValue = 1 Then
                lblMessage.Text = "<font color=""black"">Status: Custom keyword updated.</font>"
                Call BindConfiguration()
            Else
                lblMessage.Text = "Status: Failed to update custom keyword. Please try again."
            End If
        Catch ex As Exception
            Response.Write("SaveKeyword-" & ex.Message)
        Finally
            config = Nothing
            returnValue = Nothing
        End Try
    End Sub

#End Region

#Region "Bind Configuration"

    ''' <summary>
    ''' Fetches the configuration for the current user and caches it in Session under
    ''' "Configuration". When no rows come back the Session entry is left unchanged, so an older
    ''' cached copy survives.
    ''' </summary>
    Private Sub BindConfiguration()
        Dim ds As New DataSet
        Dim conf As New Wellatro.Lookup.Configuration

        Try
            If Application.Item("Live") = True Then
                conf.UserID = CType(Session.Item("WebUserID"), Integer)
            Else
                conf.UserID = 1
            End If

            ds = CType(GarreNex.getConfiguration(conf), DataSet)

            If ds.Tables(0).Rows.Count > 0 Then
                Session.Item("Configuration") = ds
            End If
        Catch ex As Exception
            Response.Write("BindConfiguration-" & ex.Message)
        Finally
            ds.Dispose()
            conf = Nothing
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Refills the boxes with built-in captions and messages, leaving the database untouched until
    ''' Save is clicked; the categories caption is set only when that option is on.
    ''' </summary>
    Protected Sub btnDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        txtAdvanceSearch.Text = "Advanced Search"
        txtBasicSearch.Text = "Basic Search"
        txtCity.Text = "City"
        txtDistance.Text = "Search within"
        ' The default list is written one value per line, the same form CheckKeyword produces, so
        ' it passes validation unchanged.
        txtDistanceRange.Text = "5,10,25,50,100,250".Replace(",", vbCrLf)
        txtEmail.Text = "Email"
        txtFaxNo.Text = "Fax No."
        txtGo.Text = "Go"
        txtKilometers.Text = "Kilometers"
        txtMaxRecord.Text = "Number record display"
        txtMaxRecordRange.Text = "5,10,25,50,100,250".Replace(",", vbCrLf)
        txtMiles.Text = "Miles"
        txtSortAddress.Text = "Address"
        txtSortBy.Text = "Sort By"
        txtSortCity.Text = "City"
        txtSortCountry.Text = "Country"
        txtSortDistance.Text = "Distance"
        txtSortName.Text = "Name"
        txtSortState.Text = "State"
        txtState.Text = "State"
        txtTelNo.Text = "Tel No."
        txtWebsite.Text = "Web Site"
        txtZIPCode.Text = "ZIP Code"

        txtMsgZIPCodeEmpty.Text = "Status: ZIP code cannot be empty."
        txtMsgResultEmpty.Text = "Status: No store or dealer found."
        txtMsgMissingParam.Text = "Status: Please fill in at least one search option."
        If Wellatro.GarreNex.StoreCategories = True Then
            txtCustomCategories.Text = "Limit search to"
        End If
    End Sub
End Class
