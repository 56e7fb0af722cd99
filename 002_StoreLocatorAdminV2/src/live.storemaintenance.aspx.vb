' Lists stores in a paged grid that can be searched by zip code, name, state, city and country,
' and lets each row be edited or deleted. Page_Init runs on every request and loads the
' configuration row, which sets the grid's page size before any binding. On first load, Page_Load
' fills the country list and the grid; later postbacks from search, paging and delete rebind
' through BindStore. During each bind, Item_Bound reads the same configuration to colour rows and
' show or hide columns. The StrConnType setting picks, for both reading and deleting, between the
' XML file and the GarreNex data calls.
Imports System.Xml
Imports System.Configuration
Imports System.Math
Imports System.Web.UI.WebControls

Public Class live_StoreMaintenance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The Shared field belongs to the type, not to the request, so every page instance in the
    ''' application uses it. strConnType is read once and lowercased, so "XML" or "Xml" in the
    ''' setting still selects the file mode.
    ''' </summary>
    Shared strConnType As String = ConfigurationManager.AppSettings("StrConnType").ToLower
    ''' <summary>
    ''' Each request's BindSetting fills this page's own copy; Item_Bound reads its row 0.
    ''' </summary>
    Private dsConfiguration As New DataSet
    ''' <summary>
    ''' One instance per page object serves every data call in this class, including the DBNull
    ''' lookups on configuration values.
    ''' </summary>
    Private GarreNex As New Wellatro.GarreNex

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
        ' Page_Init runs on postbacks too, so dsConfiguration and PageSize are set before
        ' Page_Load, paging or item commands bind the grid.
        BindSetting()
    End Sub

#End Region

    Private Sub BindSetting()
        Dim configuration As New Wellatro.Lookup.Configuration()
        Try
            dsConfiguration = GarreNex.getConfiguration(configuration)
            ' The second DBNull argument is False where the value is used as a number, and True
            ' where it is compared with an empty string.
            If dsConfiguration.Tables(0).Rows.Count > 0 Then
                ' The DB field of the max record
                dgStore.PageSize = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ADMINMAXRECORD"), False)
            End If
        Catch ex As Exception
            ' If loading fails, the grid keeps the PageSize it already had and dsConfiguration may
            ' have no table, which later makes Item_Bound throw and write its own message.
            Response.Write("BindSetting-" & ex.Message)
        Finally
            configuration = Nothing
        End Try
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then

            BindCountry()
            BindStore()

        End If
    End Sub

    Private Sub BindCountry()

        Dim dsCountry As DataSet = New DataSet
        Try

            dsCountry = GarreNex.getCountry

            ' With no countries returned, nothing is bound and no blank entry is added, so
            ' SelectedValue stays empty and BindStore sets no country.
            If dsCountry.Tables(0).Rows.Count > 0 Then
                Me.ddlCountry.DataSource = dsCountry
                Me.ddlCountry.DataTextField = "COUNTRY_NAME"
                Me.ddlCountry.DataValueField = "COUNTRY_CODE"
                Me.ddlCountry.DataBind()

                ' The blank entry goes after the bound countries and is selected, so the first
                ' search sends no country filter until the user picks one.
                ddlCountry.Items.Add("")
                ddlCountry.Items.FindByText("").Selected = True
            End If
        Catch ex As Exception
            Response.Write("BindCountry-" & ex.Message)
        Finally
            dsCountry.Dispose()
        End Try
    End Sub

    Private Sub BindStore()
        Dim dsStore As DataSet = New DataSet
        Dim store As New Wellatro.Lookup.Store()
        Try
            ' The search values are copied from the text boxes on every call, so paging keeps the
            ' current filter rather than the one used at first load.
            store.ZipCode = txtZipCode.Text
            store.Name = txtName.Text
            store.State = txtState.Text
            store.City = txtCity.Text

            ' In live mode the user ID comes from the session; otherwise the fixed ID 1 is used,
            ' the same rule DelAccess follows.
            If Application.Item("Live") = True Then
                store.UserID = Session.Item("WebUserID")
            Else
                store.UserID = 1
            End If

            If ddlCountry.SelectedValue <> "" Then
                store.Country = ddlCountry.SelectedItem.Value
            End If
            ' In XML mode the whole file is read and the filter fields filled in above are not
            ' applied.
            If strConnType = "xml" Then
                dsStore.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "StoreLocatorAdmin\XML\XMLStore.xml")
            Else
                dsStore = GarreNex.getStore(store)
            End If

            ' When categories are off, the table gets an empty CATEGORIES column, and grid column
            ' 2 is hidden after binding.
            If Not Wellatro.GarreNex.StoreCategories Then
                dsStore.Tables(0).Columns.Add("CATEGORIES")
            End If

            dgStore.DataSource = dsStore
            ' When CurrentPageIndex is past the last page of the new result, for example after a
            ' narrower search or deleting the only row on the last page, the first page is shown
            ' again. It is checked before binding: Mono's DataGrid binds no rows there rather than throwing.
            If dgStore.CurrentPageIndex * dgStore.PageSize >= dsStore.Tables(0).Rows.Count Then dgStore.CurrentPageIndex = 0
            dgStore.DataBind()

            If Not Wellatro.GarreNex.StoreCategories Then
                dgStore.Columns(2).Visible = False
            Else
                dgStore.Columns(2).Visible = True
            End If
        Catch ex As Exception
            Response.Write("BindStore-" & ex.Message)
        Finally
            dsStore.Dispose()
            store = Nothing
        End Try
    End Sub

    Public Sub Item_Bound(ByVal sender As Object, ByVal e As DataGridItemEventArgs)
        Try
            ' Without a configuration row the grid keeps its own colours and columns.
            If dsConfiguration.Tables(0).Rows.Count = 0 Then
                ' Column 1 is hidden for every item, whether or not configuration exists.
                dgStore.Columns(1).Visible = False
                Exit Sub
            End If
            ' Header, odd and even rows each take their own configured colour; FromHtml accepts
            ' values such as "#FF0000" or a colour name, and an unparsable value throws into the
            ' Catch below.
            If e.Item.ItemType = ListItemType.Header Then
                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("HEADERCOLOR"), True) <> "" Then
                    e.Item.BackColor = System.Drawing.ColorTranslator.FromHtml(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("HEADERCOLOR"), True))
                End If
            ElseIf e.Item.ItemType = ListItemType.Item Then
                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ODDCOLOR"), True) <> "" Then
                    e.Item.BackColor = System.Drawing.ColorTranslator.FromHtml(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ODDCOLOR"), True))
                End If
            ElseIf e.Item.ItemType = ListItemType.AlternatingItem Then
                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("EVENCOLOR"), True) <> "" Then
                    e.Item.BackColor = System.Drawing.ColorTranslator.FromHtml(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("EVENCOLOR"), True))
                End If
            End If

            dgStore.Columns(1).Visible = False
            ' Column visibility is set only while the header is bound; the header is bound before
            ' the data rows, and the setting applies to the whole column. A value of 1 shows a
            ' column, and any other value, such as 0, hides it.
            If e.Item.ItemType = ListItemType.Header Then
                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEZIPCODE"), False) = 1 Then
                    dgStore.Columns(3).Visible = True
                Else
                    dgStore.Columns(3).Visible = False
                End If

                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLENAME"), False) = 1 Then
                    dgStore.Columns(4).Visible = True
                Else
                    dgStore.Columns(4).Visible = False
                End If

                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEADDRESS1"), False) = 1 Then
                    dgStore.Columns(5).Visible = True
                Else
                    dgStore.Columns(5).Visible = False
                End If

                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECITY"), False) = 1 Then
                    dgStore.Columns(6).Visible = True
                Else
                    dgStore.Columns(6).Visible = False
                End If

                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLESTATE"), False) = 1 Then
                    dgStore.Columns(7).Visible = True
                Else
                    dgStore.Columns(7).Visible = False
                End If

                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECOUNTRY"), False) = 1 Then
                    dgStore.Columns(8).Visible = True
                Else
                    dgStore.Columns(8).Visible = False
                End If

                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLETELNO"), False) = 1 Then
                    dgStore.Columns(9).Visible = True
                Else
                    dgStore.Columns(9).Visible = False
                End If

                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEFAXNO"), False) = 1 Then
                    dgStore.Columns(10).Visible = True
                Else
                    dgStore.Columns(10).Visible = False
                End If

                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEEMAIL"), False) = 1 Then
                    dgStore.Columns(11).Visible = True
                Else
                    dgStore.Columns(11).Visible = False
                End If

                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLEWEBSITE"), False) = 1 Then
                    dgStore.Columns(12).Visible = True
                Else
                    dgStore.Columns(12).Visible = False
                End If

                ' Each custom setting is both switch and caption: a value such as "Opening hours"
                ' shows column 13 and puts that text in its header cell, while an empty value
                ' hides the column.
                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM1"), True) <> "" Then
                    dgStore.Columns(13).Visible = True
                    e.Item.Cells(13).Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM1"), True)
                Else
                    dgStore.Columns(13).Visible = False
                End If

                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM2"), True) <> "" Then
                    dgStore.Columns(14).Visible = True
                    e.Item.Cells(14).Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM2"), True)
                Else
                    dgStore.Columns(14).Visible = False
                End If

                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM3"), True) <> "" Then
                    dgStore.Columns(15).Visible = True
                    e.Item.Cells(15).Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM3"), True)
                Else
                    dgStore.Columns(15).Visible = False
                End If

                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM4"), True) <> "" Then
                    dgStore.Columns(16).Visible = True
                    e.Item.Cells(16).Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM4"), True)
                Else
                    dgStore.Columns(16).Visible = False
                End If

                If GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM5"), True) <> "" Then
                    dgStore.Columns(17).Visible = True
                    e.Item.Cells(17).Text = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0).Item("ENABLECUSTOM5"), True)
                Else
                    dgStore.Columns(17).Visible = False
                End If

            End If
        Catch ex As Exception
            Response.Write("Item_Bound-" & ex.Message)
        End Try
    End Sub

    Public Sub dgStore_PageIndexChanged(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs)
        ' With PageSize 10, picking page 2 sets index 1, and BindStore re-queries and shows rows
        ' 10 to 19 of the new result.
        dgStore.CurrentPageIndex = e.NewPageIndex
        BindStore()
    End Sub

    Private Sub DelAccess(ByVal intID As Integer)
        Dim store As New Wellatro.Lookup.Store()
        Dim n As Integer
        Try
            store.ID = intID
            If Application.Item("Live") = True Then
                store.UserID = Session.Item("WebUserID")
            Else
                store.UserID = 1
            End If
            ' Success means exactly one row affected: only then is the grid rebound. A result of 0
            ' or more than 1 shows the failure status and leaves the grid as it was.
            n = GarreNex.deleteStore(store)
            If (n = 1) Then
                lblMessage.Text = "<font color=""black"">Status: Store deleted.</font>"
                BindStore()
            Else
                lblMessage.Text = "Status: Failed to deleted."
            End If

        Catch ex As Exception
            Response.Write("DelAccess-" & ex.Message)
        Finally
            n = Nothing
            store = Nothing
        End Try
    End Sub

    Private Sub DelXML(ByVal intID As Integer)
        Dim dsXml As New DataSet
        Try
            dsXml.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "StoreLocatorAdmin\XML\XMLStore.xml")
            ' The id is compared as text inside quotes, for example id='5', and only the first
            ' matching row is deleted if there are several.
            dsXml.Tables(0).DefaultView.RowFilter() = "id='" & intID & "'"
            If dsXml.Tables(0).DefaultView.Count > 0 Then
                dsXml.Tables(0).DefaultView.Delete(0)
            End If
            dsXml.Tables(0).DefaultView.RowFilter() = ""
            ' The deleted row is marked Deleted in the table, so WriteXml leaves it out, and the
            ' rest of the file is written back in full.
            dsXml.WriteXml(AppDomain.CurrentDomain.BaseDirectory & "StoreLocatorAdmin\XML\XMLStore.xml")
        Catch ex As Exception
            Response.Write("DelXML-" & ex.Message)
            ' Any failure, such as a missing file or one with no table, falls back to CreateXML,
            ' which itself rebinds the grid before BindStore below runs again.
            CreateXML()
        Finally
            dsXml.Dispose()
        End Try
        BindStore()
    End Sub

    Private Sub CreateXML()
        ' Create new DataSet
        Dim dsXml As New DataSet("root")

        ' Create new DataTable
        Dim dt As New DataTable("record")

        dt.Columns.Add(New DataColumn("aid"))
        dt.Columns.Add(New DataColumn("name"))
        dt.Columns.Add(New DataColumn("dept"))
        dt.Columns.Add(New DataColumn("salary"))

        'Add a new row to the DataTable
        Dim dr As DataRow = dt.NewRow

        'Add defualt data to each column within the new row
        dr(0) = "1"
        dr(1) = "No Data"
        dr(2) = "No Data"
        dr(3) = "No Data"

        'Add the row to the DataTable 
        dt.Rows.Add(dr)

        'Add the DataTable to the DataSet
        dsXml.Tables.Add(dt)

        ' The grid briefly shows a single placeholder record with columns aid, name, dept and
        ' salary before BindStore rebinds it from the configured source.
        dgStore.DataSource = dsXml
        Try
            dgStore.DataBind()
        Catch ex As Exception
            ' Binding one row can fail when CurrentPageIndex is past the first page, so the retry
            ' starts from page 0.
            dgStore.CurrentPageIndex = 0
            dgStore.DataBind()
        End Try

        ' Server.MapPath resolves sample.xml relative to the folder of the current request, not
        ' the StoreLocatorAdmin\XML folder used by DelXML and BindStore.
        dsXml.WriteXml(Server.MapPath("sample.xml"))

        dsXml.Dispose()
        dt.Dispose()
        dr = Nothing
        BindStore()
    End Sub

    Private Sub btnAddStore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStore.Click
        ' No id query value is passed here, whereas Item_Command's edit path passes ?id= with the
        ' row's store ID.
        Response.Redirect("storeupdate.aspx")
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' The previous delete status is cleared; the page index is kept and is reset by BindStore
        ' only when it falls past the new last page.
        lblMessage.Text = ""
        BindStore()
    End Sub

    Public Sub Item_Command(ByVal source As Object, ByVal e As DataGridCommandEventArgs)
        Dim lblID As Label
        Try
            ' The hidden lblIID label in each row holds the store ID; items without it, such as
            ' pager rows, are ignored.
            lblID = CType(e.Item.FindControl("lblIID"), Label)
            If Not lblID Is Nothing Then
                ' The clicked button's ID picks the action, so both row buttons must stay Buttons
                ' with the IDs btnDelete and btnEdit. A non-numeric ID makes CInt throw, and that
                ' error is written by the Catch below.
                Dim btn As Button = e.CommandSource
                Dim command As String = btn.ID
                If command = "btnDelete" Then
                    ' Deletion follows the same StrConnType choice as BindStore, so the grid is
                    ' always reloaded from the store it was deleted from.
                    If strConnType = "xml" Then
                        DelXML(CInt(lblID.Text))
                    Else
                        DelAccess(CInt(lblID.Text))
                    End If
                ElseIf command = "btnEdit" Then
                    Response.Redirect("storeupdate.aspx?id=" + lblID.Text)
                End If
            End If
        Catch ex As Exception
            Response.Write("Item_Command-" & ex.Message)
        Finally
            lblID = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Header and footer items have no btnDelete, so FindControl returns Nothing. The
    ''' resulting exception is swallowed, which skips those items. Pager items are skipped before
    ''' FindControl: on Mono it leaves their page links unfindable when they post back.
    ''' </summary>
    Public Sub dsStore_OnItemCreated(ByVal sender As Object, ByVal e As DataGridItemEventArgs)
        'Add Client-Side ONCLICK Event
        Dim btnDelete As Button
        If e.Item.ItemType = ListItemType.Pager Then Exit Sub
        btnDelete = e.Item.FindControl("btnDelete")
        Try
            ' If the user cancels the confirm box, the handler returns false and the browser sends
            ' no postback, so Item_Command never receives that delete.
            btnDelete.Attributes.Add("onclick", "return confirm(""Are you sure you want to delete the selected record?"")")
        Catch ex As Exception

        End Try
    End Sub

End Class
