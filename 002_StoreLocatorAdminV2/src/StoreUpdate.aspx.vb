Imports System.Configuration

Partial Class live_StoreUpdate
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Read once per application domain, because the field is Shared, and lowercased so that "XML"
    ''' or "Xml" in the configuration also selects the XML-file branches. The StrConnType app
    ''' setting must exist, because ToLower is called on it directly. Any value other than "xml"
    ''' sends reads and writes through GarreNex instead of the XML files.
    ''' </summary>
    Private Shared strConnType As String = System.Configuration.ConfigurationManager.AppSettings("StrConnType").ToLower
    ''' <summary>
    ''' A new instance is created for each request. It serves the non-XML load and save calls and
    ''' the DBNull helper that every field read goes through.
    ''' </summary>
    Private GarreNex As New Wellatro.GarreNex

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtAddress As System.Web.UI.WebControls.TextBox

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Work happens only on the first GET, so posted-back form values are not overwritten by a
    ''' fresh load. BindCountry must run before BindStore, because BindStore sets
    ''' ddlCountry.SelectedValue and that value must already be in the bound list.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not Page.IsPostBack Then
            BindCountry()
            BindCustom()
            ' Any query string at all puts the page in edit mode, not just one carrying "id".
            ' Submit uses the same test, so loading and saving always agree on add versus update.
            If Request.QueryString.Count > 0 Then
                BindStore()
            End If
            ' The categories panel is hidden here when the feature is off. BindStore only ever
            ' turns it on, so with the feature off it stays hidden in both add and edit mode.
            If Wellatro.GarreNex.StoreCategories = False Then
                pnlCategories.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes labels for the five custom store fields from the first row of the configuration
    ''' lookup. A label is replaced only when its ENABLECUSTOMn value, after DBNull, is not an empty
    ''' string. Otherwise the label keeps the text it was given in the markup.
    ''' </summary>
    Private Sub BindCustom()
        Dim lookup As New Wellatro.Lookup.Configuration
        Dim ds As New DataSet
        Try
            ds = GarreNex.getConfiguration(lookup)
            If ds.Tables(0).Rows.Count > 0 Then
                ' Each of the five checks reads the same first row. For example, if ENABLECUSTOM2
                ' holds "Opening hours", lblCustom2 shows "Opening hours" and the other four
                ' labels keep their markup text.
                If Not GarreNex.DBNull(ds.Tables(0).Rows(0).Item("ENABLECUSTOM1"), True) = "" Then
                    lblCustom1.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("ENABLECUSTOM1"), True)
                End If
                If Not GarreNex.DBNull(ds.Tables(0).Rows(0).Item("ENABLECUSTOM2"), True) = "" Then
                    lblCustom2.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("ENABLECUSTOM2"), True)
                End If
                If Not GarreNex.DBNull(ds.Tables(0).Rows(0).Item("ENABLECUSTOM3"), True) = "" Then
                    lblCustom3.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("ENABLECUSTOM3"), True)
                End If
                If Not GarreNex.DBNull(ds.Tables(0).Rows(0).Item("ENABLECUSTOM4"), True) = "" Then
                    lblCustom4.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("ENABLECUSTOM4"), True)
                End If
                If Not GarreNex.DBNull(ds.Tables(0).Rows(0).Item("ENABLECUSTOM5"), True) = "" Then
                    lblCustom5.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("ENABLECUSTOM5"), True)
                End If
            End If
        Catch ex As Exception
            ' Errors are written into the response rather than rethrown, so the rest of Page_Load
            ' still runs and the form still renders.
            Response.Write("BindCustom-" & ex.Message)
        Finally
            lookup = Nothing
            ' ds starts as a New DataSet, so the Finally block has an object to dispose even if
            ' getConfiguration throws before assigning it.
            ds.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the country drop-down with COUNTRY_NAME as the text and COUNTRY_CODE as the value.
    ''' BindStore and the save methods read and write this value.
    ''' </summary>
    Private Sub BindCountry()
        Dim ds As New DataSet
        Try
            ds = GarreNex.getCountry()
            If ds.Tables(0).Rows.Count > 0 Then
                ddlCountry.DataSource = ds
                ddlCountry.DataTextField = "COUNTRY_NAME"
                ddlCountry.DataValueField = "COUNTRY_CODE"
                ddlCountry.DataBind()
                ' "US" is preselected for new stores. BindStore later replaces it when an existing
                ' store is loaded. If no item has the value "US", setting SelectedValue raises an
                ' exception, which the Catch below writes to the response.
                ddlCountry.SelectedValue = "US"
            End If
        Catch ex As Exception
            Response.Write("BindCountry-" & ex.Message)
        Finally
            ds.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the store named by the "id" query-string value into the form. In XML mode it filters
    ''' XMLStore.xml. Otherwise it asks GarreNex for the store, scoped to a user id. Only the first
    ''' matching row is used.
    ''' </summary>
    Private Sub BindStore()
        Dim ds As New DataSet
        Dim lookup As New Wellatro.Lookup.Store
        Dim dr() As DataRow
        Try
            If strConnType = "xml" Then
                ds.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "StoreLocatorAdmin\XML\XMLStore.xml")
                ' Single quotes in the id are doubled so the value stays inside the quoted literal
                ' of the DataTable filter. For example, id=5 produces the filter ID='5', and
                ' id=a'b produces ID='a''b'.
                dr = ds.Tables(0).Select("ID='" & Replace(Request.QueryString.Item("id"), "'", "''") & "'")
            Else
                lookup.ID = Request.QueryString.Item("id")
                ' In live mode the lookup is scoped to the signed-in user from the session.
                ' Outside live mode a fixed user id of 1 is used. AddStoreAccess and
                ' UpdateStoreAccess apply the same rule when saving.
                If Application("Live") = True Then
                    lookup.UserID = Session("WebUserID")
                Else
                    lookup.UserID = 1
                End If
                ds = GarreNex.getStore(lookup)
                If ds.Tables(0).Rows.Count > 0 Then
                    dr = ds.Tables(0).Select()
                End If
            End If
            ' Guards both an empty XML filter result and the non-XML case where no rows came back
            ' and dr was never assigned. In either case the form keeps its blank or default
            ' values.
            If dr IsNot Nothing AndAlso dr.Length > 0 Then
                txtZipCode.Text = GarreNex.DBNull(dr(0)("ZIPCODE"), True)
                txtName.Text = GarreNex.DBNull(dr(0)("NAME"), True)
                txtAddress1.Text = GarreNex.DBNull(dr(0)("ADDRESS1"), True)
                txtAddress2.Text = GarreNex.DBNull(dr(0)("ADDRESS2"), True)
                txtCity.Text = GarreNex.DBNull(dr(0)("CITY"), True)
                txtState.Text = GarreNex.DBNull(dr(0)("STATE"), True)
                ' The stored country code must match an item bound by BindCountry. An unknown code
                ' raises an exception here, which is caught, and the fields after this line stay
                ' empty.
                ddlCountry.SelectedValue = GarreNex.DBNull(dr(0)("COUNTRY"), True)
                txtTelNo.Text = GarreNex.DBNull(dr(0)("TELNO"), True)
                txtFaxNo.Text = GarreNex.DBNull(dr(0)("FAXNO"), True)
                txtEmailAddress.Text = GarreNex.DBNull(dr(0)("EMAIL"), True)
                txtWebSite.Text = GarreNex.DBNull(dr(0)("WEBSITE"), True)
                txtCustom1.Text = GarreNex.DBNull(dr(0)("CUSTOM1"), True)
                txtCustom2.Text = GarreNex.DBNull(dr(0)("CUSTOM2"), True)
                txtCustom3.Text = GarreNex.DBNull(dr(0)("CUSTOM3"), True)
                txtCustom4.Text = GarreNex.DBNull(dr(0)("CUSTOM4"), True)
                txtCustom5.Text = GarreNex.DBNull(dr(0)("CUSTOM5"), True)
                ' Only the exact value "1" checks the box. The XML save methods write "1" or "0",
                ' and any other stored value leaves the box unchecked.
                If dr(0)("PREFERRED") = "1" Then
                    chkPreferred.Checked = True
                Else
                    chkPreferred.Checked = False
                End If
                If dr(0)("HIDDEN") = "1" Then
                    chkHidden.Checked = True
                Else
                    chkHidden.Checked = False
                End If
                ' CATEGORIES is read only when the feature is on, so an XML store file written
                ' without that column does not fail here while the feature is off.
                If Wellatro.GarreNex.StoreCategories = True Then
                    pnlCategories.Visible = True
                    txtCategories.Text = GarreNex.DBNull(dr(0)("CATEGORIES"), True)
                End If
            End If
        Catch ex As Exception
            Response.Write("BindStore-" & ex.Message)
        Finally
            ds.Dispose()
            dr = Nothing
            lookup = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Saves a new store through GarreNex from the form values. In live mode, a session without a
    ''' "Member" entry is first held to the store limit.
    ''' </summary>
    Private Sub AddStoreAccess()
        Dim lookup As New Wellatro.Lookup.Store
        Dim iCount As Integer
        Try
            ' Members and non-live runs skip the limit. When CheckStoreLimit returns True it has
            ' already set lblMessage, and nothing is saved.
            If Application("Live") = True Then
                If Session("Member") Is Nothing Then
                    If CheckStoreLimit() = True Then
                        Exit Sub
                    End If
                End If
            End If
            If Wellatro.GarreNex.StoreCategories = True Then
                lookup.Categories = txtCategories.Text
            End If
            lookup.ZipCode = txtZipCode.Text
            lookup.Name = txtName.Text
            lookup.Address1 = txtAddress1.Text
            lookup.Address2 = txtAddress2.Text
            lookup.City = txtCity.Text
            lookup.State = txtState.Text
            ' SelectedItem is never Nothing here as long as BindCountry bound at least one
            ' country.
            lookup.Country = ddlCountry.SelectedItem.Value
            lookup.TelNo = txtTelNo.Text
            lookup.FaxNo = txtFaxNo.Text
            lookup.Email = txtEmailAddress.Text
            lookup.Website = txtWebSite.Text
            lookup.Custom1 = txtCustom1.Text
            lookup.Custom2 = txtCustom2.Text
            lookup.Custom3 = txtCustom3.Text
            lookup.Custom4 = txtCustom4.Text
            lookup.Custom5 = txtCustom5.Text
            If Application("Live") = True Then
                lookup.UserID = Session("WebUserID")
            Else
                lookup.UserID = 1
            End If
            ' The flags go to GarreNex as integers 1 and 0. The XML path stores them as the
            ' strings "1" and "0".
            If chkPreferred.Checked = True Then
                lookup.Preferred = 1
            Else
                lookup.Preferred = 0
            End If
            If chkHidden.Checked = True Then
                lookup.Hidden = 1
            Else
                lookup.Hidden = 0
            End If
            ' A result of exactly 1 is treated as success and sends the browser to the maintenance
            ' list. Any other count, including 0, leaves the user on the form with a failure
            ' message.
            iCount = GarreNex.addStore(lookup)
            If iCount = 1 Then
                lblMessage.Text = "<font color=""black"">Status: Store added.</font>"
                Response.Redirect("storemaintenance.aspx")
            Else
                lblMessage.Text = "Status: Failed to add store."
            End If
        Catch ex As Exception
            Response.Write("AddStoreAccess-" & ex.Message)
        Finally
            lookup = Nothing
            iCount = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the current user already owns at least StoreLimit stores, and sets the
    ''' message shown to the user. The count is the number of rows getStore returns for a lookup
    ''' that carries only the user id, not a store id.
    ''' </summary>
    Private Function CheckStoreLimit() As Boolean
        Dim ds As New DataSet
        Dim lookup As New Wellatro.Lookup.Store
        Dim StoreLimit As Integer
        Try
            ' Without a session value the limit defaults to 100. For example, a user with 100
            ' stores and no session limit gets True and the add is blocked. With 99 stores, False
            ' is returned and the add proceeds.
            If Session("StoreLimit") Is Nothing Then
                StoreLimit = 100
            Else
                StoreLimit = CInt(Session("StoreLimit"))
            End If
            lookup.UserID = Session("WebUserID")
            ds = GarreNex.getStore(lookup)
            If ds.Tables(0).Rows.Count >= StoreLimit Then
                lblMessage.Text = "You have reach maximum " & StoreLimit & " stores."
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Response.Write("CheckStoreLimit-" & ex.Message)
            ' On any error the method reports "not at the limit", so AddStoreAccess goes on to
            ' save the store.
            Return False
        Finally
            ds.Dispose()
            lookup = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same field mapping as AddStoreAccess, plus the store id from the query string. No store
    ''' limit is checked, because the store already exists.
    ''' </summary>
    Private Sub UpdateStoreAccess()
        Dim lookup As New Wellatro.Lookup.Store
        Dim iCount As Integer
        Try
            If Wellatro.GarreNex.StoreCategories = True Then
                lookup.Categories = txtCategories.Text
            End If
            lookup.ZipCode = txtZipCode.Text
            lookup.Name = txtName.Text
            lookup.Address1 = txtAddress1.Text
            lookup.Address2 = txtAddress2.Text
            lookup.City = txtCity.Text
            lookup.State = txtState.Text
            lookup.Country = ddlCountry.SelectedItem.Value
            lookup.TelNo = txtTelNo.Text
            lookup.FaxNo = txtFaxNo.Text
            lookup.Email = txtEmailAddress.Text
            lookup.Website = txtWebSite.Text
            lookup.Custom1 = txtCustom1.Text
            lookup.Custom2 = txtCustom2.Text
            lookup.Custom3 = txtCustom3.Text
            lookup.Custom4 = txtCustom4.Text
            lookup.Custom5 = txtCustom5.Text
            If Application("Live") = True Then
                lookup.UserID = Session("WebUserID")
            Else
                lookup.UserID = 1
            End If
            If chkPreferred.Checked = True Then
                lookup.Preferred = 1
            Else
                lookup.Preferred = 0
            End If
            If chkHidden.Checked = True Then
                lookup.Hidden = 1
            Else
                lookup.Hidden = 0
            End If
            ' The id is taken from the query string as it stands. Submit only reaches this method
            ' when the query string is non-empty.
            lookup.ID = Request.QueryString.Item("id")
            iCount = GarreNex.updateStore(lookup)
            ' As in AddStoreAccess, only exactly one affected row counts as success and triggers
            ' the redirect.
            If iCount = 1 Then
                lblMessage.Text = "<font color=""black"">Status: Store updated.</font>"
                Response.Redirect("storemaintenance.aspx")
            Else
                lblMessage.Text = "Status: Failed to update store."
            End If
        Catch ex As Exception
            Response.Write("UpdateStoreAccess-" & ex.Message)
        Finally
            lookup = Nothing
            iCount = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Appends a new store row to XMLStore.xml and rewrites the whole file. The file must already
    ''' exist for ReadXml. If it holds no tables yet, the schema from BuildDataTable is added first.
    ''' </summary>
    Private Sub AddStoreXML()
        Dim ds As New DataSet
        Dim dt As New DataTable
        Dim dr As DataRow
        Try
            ds.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "StoreLocatorAdmin\XML\XMLStore.xml")
            If ds.Tables.Count = 0 Then
                dt = BuildDataTable()
                ds.Tables.Add(dt)
            End If
            ' Repeats Submit's required-field check. It runs before getID, so rejected input does
            ' not use up a store id in the counter.
            If txtZipCode.Text = "" Or txtName.Text = "" Then
                lblMessage.Text = "Status: Please fill in all the required field."
                Exit Sub
            End If
            dr = ds.Tables(0).NewRow
            ' getID increments and saves the counter in XMLConfig.xml before the row is written.
            ' If a later step fails, that id is skipped rather than reused.
            dr.Item("ID") = getID()
            dr.Item("ZIPCODE") = txtZipCode.Text
            dr.Item("NAME") = txtName.Text
            dr.Item("ADDRESS1") = txtAddress1.Text
            dr.Item("ADDRESS2") = txtAddress2.Text
            dr.Item("CITY") = txtCity.Text
            dr.Item("STATE") = txtState.Text
            dr.Item("COUNTRY") = ddlCountry.SelectedItem.Value
            dr.Item("TELNO") = txtTelNo.Text
            dr.Item("FAXNO") = txtFaxNo.Text
            dr.Item("EMAIL") = txtEmailAddress.Text
            dr.Item("WEBSITE") = txtWebSite.Text
            dr.Item("CUSTOM1") = txtCustom1.Text
            dr.Item("CUSTOM2") = txtCustom2.Text
            dr.Item("CUSTOM3") = txtCustom3.Text
            dr.Item("CUSTOM4") = txtCustom4.Text
            dr.Item("CUSTOM5") = txtCustom5.Text
            If chkPreferred.Checked = True Then
                dr.Item("PREFERRED") = "1"
            Else
                dr.Item("PREFERRED") = "0"
            End If
            If chkHidden.Checked = True Then
                dr.Item("HIDDEN") = "1"
            Else
                dr.Item("HIDDEN") = "0"
            End If
            ' The row was created from Tables(0) but is added through the table named "STORE". The
            ' file's first table is expected to be that STORE table, as BuildDataTable names it.
            ds.Tables("STORE").Rows.Add(dr)
            ' WriteXml replaces the file with the full DataSet, so the new row is saved together
            ' with every existing store.
            ds.WriteXml(AppDomain.CurrentDomain.BaseDirectory & "StoreLocatorAdmin\XML\XMLStore.xml")
        Catch ex As Exception
            Response.Write("InsertStore-" & ex.Message)
        Finally
            ds.Dispose()
            dr = Nothing
            dt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Updates the store whose ID matches the "id" query-string value in XMLStore.xml, and rewrites
    ''' the file. If no row matches, nothing is written and no message is set.
    ''' </summary>
    Private Sub UpdateStoreXML()
        Dim ds As New DataSet
        Dim iCountLoop As Integer
        Try
            ds.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "StoreLocatorAdmin\XML\XMLStore.xml")
            For iCountLoop = 0 To ds.Tables(0).Rows.Count - 1
                ' The ID is compared with the query-string text. The first matching row is
                ' changed, the file is written once, and the loop stops. Any later rows with the
                ' same ID are left untouched.
                If ds.Tables("STORE").Rows(iCountLoop).Item("ID") = Request.QueryString("id") Then
                    ds.Tables("STORE").Rows(iCountLoop).Item("ZIPCODE") = txtZipCode.Text
                    ds.Tables("STORE").Rows(iCountLoop).Item("NAME") = txtName.Text
                    ds.Tables("STORE").Rows(iCountLoop).Item("ADDRESS1") = txtAddress1.Text
                    ds.Tables("STORE").Rows(iCountLoop).Item("ADDRESS2") = txtAddress2.Text
                    ds.Tables("STORE").Rows(iCountLoop).Item("CITY") = txtCity.Text
                    ds.Tables("STORE").Rows(iCountLoop).Item("STATE") = txtState.Text
                    ds.Tables("STORE").Rows(iCountLoop).Item("COUNTRY") = ddlCountry.SelectedItem.Value
                    ds.Tables("STORE").Rows(iCountLoop).Item("TELNO") = txtTelNo.Text
                    ds.Tables("STORE").Rows(iCountLoop).Item("FAXNO") = txtFaxNo.Text
                    ds.Tables("STORE").Rows(iCountLoop).Item("EMAIL") = txtEmailAddress.Text
                    ds.Tables("STORE").Rows(iCountLoop).Item("WEBSITE") = txtWebSite.Text
                    ds.Tables("STORE").Rows(iCountLoop).Item("CUSTOM1") = txtCustom1.Text
                    ds.Tables("STORE").Rows(iCountLoop).Item("CUSTOM2") = txtCustom2.Text
                    ds.Tables("STORE").Rows(iCountLoop).Item("CUSTOM3") = txtCustom3.Text
                    ds.Tables("STORE").Rows(iCountLoop).Item("CUSTOM4") = txtCustom4.Text
                    ds.Tables("STORE").Rows(iCountLoop).Item("CUSTOM5") = txtCustom5.Text
                    If chkPreferred.Checked = True Then
                        ds.Tables("STORE").Rows(iCountLoop).Item("PREFERRED") = "1"
                    Else
                        ds.Tables("STORE").Rows(iCountLoop).Item("PREFERRED") = "0"
                    End If
                    If chkHidden.Checked = True Then
                        ds.Tables("STORE").Rows(iCountLoop).Item("HIDDEN") = "1"
                    Else
                        ds.Tables("STORE").Rows(iCountLoop).Item("HIDDEN") = "0"
                    End If
                    ds.WriteXml(AppDomain.CurrentDomain.BaseDirectory & "StoreLocatorAdmin\XML\XMLStore.xml")
                    Exit For
                End If
            Next
        Catch ex As Exception
            Response.Write("UpdateStore-" & ex.Message)
        Finally
            ds.Dispose()
            iCountLoop = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Takes the next store id from the STOREID counter in the first AUTORUNNING row of
    ''' XMLConfig.xml. The counter is incremented and written back before returning, so each call
    ''' yields a new number. For example, a stored 41 becomes 42, and 42 is returned.
    ''' </summary>
    Private Function getID() As String
        Dim ds As New DataSet
        Try
            ds.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "StoreLocatorAdmin\XML\XMLConfig.xml")
            ' Integer.Parse requires the stored counter to be numeric text. Any other value throws
            ' and goes to the Catch below.
            ds.Tables("AUTORUNNING").Rows(0).Item("STOREID") = Integer.Parse(ds.Tables("AUTORUNNING").Rows(0).Item("STOREID")) + 1
            ds.WriteXml(AppDomain.CurrentDomain.BaseDirectory & "StoreLocatorAdmin\XML\XMLConfig.xml")
            Return ds.Tables("AUTORUNNING").Rows(0).Item("STOREID")
        Catch ex As Exception
            Response.Write("getID-" & ex.Message)
            ' Without a new ID the store is not saved.
            Throw
        Finally
            ds.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Builds an empty STORE table for a store file that has no tables yet. The name "STORE" lets
    ''' AddStoreXML reach it with Tables("STORE").
    ''' </summary>
    Private Function BuildDataTable()
        Dim dt As New DataTable("STORE")
        Dim dcID As New DataColumn
        ' ID is the only Int32 column. Every other column is a string, including PREFERRED and
        ' HIDDEN, which hold "1" or "0".
        dcID.DataType = System.Type.GetType("System.Int32")
        dcID.ColumnName = "ID"
        dt.Columns.Add(dcID)
        Dim dcZC As New DataColumn
        dcZC.DataType = System.Type.GetType("System.String")
        dcZC.ColumnName = "ZIPCODE"
        dt.Columns.Add(dcZC)
        Dim dcNAME As New DataColumn
        dcNAME.DataType = System.Type.GetType("System.String")
        dcNAME.ColumnName = "NAME"
        dt.Columns.Add(dcNAME)
        Dim dcAD As New DataColumn
        dcAD.DataType = System.Type.GetType("System.String")
        dcAD.ColumnName = "ADDRESS1"
        dt.Columns.Add(dcAD)
        Dim dcAD2 As New DataColumn
        dcAD2.DataType = System.Type.GetType("System.String")
        dcAD2.ColumnName = "ADDRESS2"
        dt.Columns.Add(dcAD2)
        Dim dcCI As New DataColumn
        dcCI.DataType = System.Type.GetType("System.String")
        dcCI.ColumnName = "CITY"
        dt.Columns.Add(dcCI)
        Dim dcST As New DataColumn
        dcST.DataType = System.Type.GetType("System.String")
        dcST.ColumnName = "STATE"
        dt.Columns.Add(dcST)
        Dim dcCO As New DataColumn
        dcCO.DataType = System.Type.GetType("System.String")
        dcCO.ColumnName = "COUNTRY"
        dt.Columns.Add(dcCO)
        Dim dcTN As New DataColumn
        dcTN.DataType = System.Type.GetType("System.String")
        dcTN.ColumnName = "TELNO"
        dt.Columns.Add(dcTN)
        Dim dcFN As New DataColumn
        dcFN.DataType = System.Type.GetType("System.String")
        dcFN.ColumnName = "FAXNO"
        dt.Columns.Add(dcFN)
        Dim dcEMAIL As New DataColumn
        dcEMAIL.DataType = System.Type.GetType("System.String")
        dcEMAIL.ColumnName = "EMAIL"
        dt.Columns.Add(dcEMAIL)
        Dim dcWS As New DataColumn
        dcWS.DataType = System.Type.GetType("System.String")
        dcWS.ColumnName = "WEBSITE"
        dt.Columns.Add(dcWS)
        Dim dcC1 As New DataColumn
        dcC1.DataType = System.Type.GetType("System.String")
        dcC1.ColumnName = "CUSTOM1"
        dt.Columns.Add(dcC1)
        Dim dcC2 As New DataColumn
        dcC2.DataType = System.Type.GetType("System.String")
        dcC2.ColumnName = "CUSTOM2"
        dt.Columns.Add(dcC2)
        Dim dcC3 As New DataColumn
        dcC3.DataType = System.Type.GetType("System.String")
        dcC3.ColumnName = "CUSTOM3"
        dt.Columns.Add(dcC3)
        Dim dcC4 As New DataColumn
        dcC4.DataType = System.Type.GetType("System.String")
        dcC4.ColumnName = "CUSTOM4"
        dt.Columns.Add(dcC4)
        Dim dcC5 As New DataColumn
        dcC5.DataType = System.Type.GetType("System.String")
        dcC5.ColumnName = "CUSTOM5"
        dt.Columns.Add(dcC5)
        Dim dcPREFERRED As New DataColumn
        dcPREFERRED.DataType = System.Type.GetType("System.String")
        ' There is no CATEGORIES column, so a file created from this schema has no category data.
        ' BindStore reads that column only when categories are enabled.
        dcPREFERRED.ColumnName = "PREFERRED"
        dt.Columns.Add(dcPREFERRED)
        Dim dcHIDDEN As New DataColumn
        dcHIDDEN.DataType = System.Type.GetType("System.String")
        dcHIDDEN.ColumnName = "HIDDEN"
        dt.Columns.Add(dcHIDDEN)
        Return dt
    End Function

    ''' <summary>
    ''' The message is cleared first, so a status left over from an earlier postback is not shown
    ''' when Submit sets no new one.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        lblMessage.Text = ""
        Submit()
    End Sub

    ''' <summary>
    ''' Requires a ZIP code and a store name. Only the first missing field is reported. It then
    ''' picks update or add from the query string, matching Page_Load's test, and picks the XML or
    ''' GarreNex path from strConnType.
    ''' </summary>
    Public Sub Submit()
        If txtZipCode.Text = "" Then
            lblMessage.Text = "Status: ZIP code cannot be empty."
        ElseIf txtName.Text = "" Then
            lblMessage.Text = "Status: Store name cannot be empty."
        Else
            ' A non-empty query string means an existing store is being edited. The save methods
            ' read its id from "id".
            If Request.QueryString.Count > 0 Then     'Update store
                If strConnType = "xml" Then
                    UpdateStoreXML()
                Else
                    UpdateStoreAccess()
                End If
            Else     'Add store
                ' With no query string a new store is created. In XML mode it gets its id from
                ' getID. On the GarreNex path, AddStoreAccess sends no id with the lookup.
                If strConnType = "xml" Then
                    AddStoreXML()
                Else
                    AddStoreAccess()
                End If
            End If
        End If
    End Sub

End Class
