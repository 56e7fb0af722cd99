Option Explicit On
Imports StoreLocatorAdminV2.Wellatro
Imports StoreLocatorAdminV2.Wellatro.Lookup
Imports System.Configuration
Imports System.Drawing
Imports System.Web.UI.WebControls

Public Class LiveUserMaintenance
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' The one GarreNex instance handles every data call on this page: configuration, the user
    ''' list, adding, deleting and activation updates.
    ''' </summary>
    Private GarreNex As GarreNex = New GarreNex
    ''' <summary>
    ''' This field is Shared, so it is read from app settings once for the type. The value "XML"
    ''' makes BindUser and DeleteUser use the XMLStore.xml file instead of GarreNex.
    ''' </summary>
    Private Shared strConnType As String = ConfigurationManager.AppSettings("StrConnType")
    ''' <summary>
    ''' BindSetting fills this field. Item_Bound reads row 0 of its first table for the grid colors,
    ''' so it has to be filled before any DataBind in the same request.
    ''' </summary>
    Private dsConfiguration As DataSet = New DataSet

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

    ''' <summary>
    ''' BindSetting runs first so that dgUser.PageSize is set before BindUser pages the data.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each request reads its own configuration, which Item_Bound uses on postbacks too.
        BindSetting()
        ' BindUser and BindIsActive run only on the first request. On a postback the dropdown gets
        ' its items back from view state, and calling BindIsActive again would add a second YES
        ' and NO.
        If Page.IsPostBack = False Then

            BindUser()
            BindIsActive()

        End If
    End Sub
    Private Sub BindSetting()
        Dim objConfigurationInfo As Lookup.Configuration = New Lookup.Configuration
        Try
            dsConfiguration = GarreNex.getConfiguration(objConfigurationInfo)
            If dsConfiguration.Tables(0).Rows.Count > 0 Then
                ' ADMINMAXRECORD in the first configuration row sets how many users each grid page
                ' shows. If the table is empty, the grid keeps its own page size.
                dgUser.PageSize = GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("ADMINMAXRECORD"), False)
            End If

        Catch ex As Exception
            ' Errors are written into the response and not rethrown, so the rest of the page still
            ' renders.
            Response.Write("BindSetting-" & ex.Message)
        Finally
            objConfigurationInfo = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' The values match the IsActive flag, YES as 1 and NO as 0. AddUser passes the selected value
    ''' on as the new user's IsActive.
    ''' </summary>
    Private Sub BindIsActive()
        ddlIsActive.Items.Add("YES")
        ' FindByText gets back the item just added, so its value can be set apart from its text.
        ddlIsActive.Items.FindByText("YES").Value = 1
        ddlIsActive.Items.Add("NO")
        ddlIsActive.Items.FindByText("NO").Value = 0

    End Sub
    ''' <summary>
    ''' Loads the whole user list and binds it to dgUser. Each add, delete and status change calls
    ''' it so the grid shows the current data.
    ''' </summary>
    Private Sub BindUser()
        Dim ds As DataSet = New DataSet
        Dim objUserInfo As User = New User
        Try

            ' With the XML connection type the list is read from XMLStore.xml under the
            ' application base directory. Otherwise it comes from GarreNex.
            If strConnType = "XML" Then
                ds.ReadXml(System.AppDomain.CurrentDomain.BaseDirectory() & "StoreLocatorAdmin\XML\XMLStore.xml")
            Else
                ds = GarreNex.getUser(objUserInfo)
            End If

            dgUser.DataSource = ds
            ' Binding can fail when CurrentPageIndex points past the last page, for example after
            ' rows were removed. In that case the index is reset to page 0 and the bind is tried
            ' once more.
            Try
                dgUser.DataBind()
            Catch ex As Exception
                dgUser.CurrentPageIndex = 0
                dgUser.DataBind()
            End Try

        Catch ex As Exception
            Response.Write("BindUser-" & ex.Message)
        Finally
            ds.Dispose()
            objUserInfo = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a user from the XML store only when no grid row is in edit mode, that is when
    ''' EditItemIndex is -1. It then rebinds.
    ''' </summary>
    Public Sub DelXML(ByVal intUserID As Integer)
        If dgUser.EditItemIndex = -1 Then
            Dim dsTmp As DataSet = New DataSet
            Try
                dsTmp.ReadXml(System.AppDomain.CurrentDomain.BaseDirectory() & "StoreLocatorAdmin\XML\XMLStore.xml")
                ' The filter narrows the view to rows whose id matches. Only the first match is
                ' deleted, so any duplicate ids stay in the file.
                dsTmp.Tables(0).DefaultView.RowFilter = "id='" & intUserID & "'"
                If dsTmp.Tables(0).DefaultView.Count > 0 Then
                    dsTmp.Tables(0).DefaultView.Delete(0)
                End If
                ' Once the filter is cleared, the whole DataSet, minus the deleted row, is written
                ' back to the same file.
                dsTmp.Tables(0).DefaultView.RowFilter = ""
                dsTmp.WriteXml(System.AppDomain.CurrentDomain.BaseDirectory() & "StoreLocatorAdmin\XML\XMLStore.xml")
            Catch ex As Exception
                Response.Write("DelXML-" & ex.Message)
                ' If reading, deleting or writing fails, the error is shown and CreateXML binds
                ' its placeholder grid.
                CreateXML()
            Finally
                dsTmp.Dispose()
            End Try

            BindUser()
        End If
    End Sub

    ''' <summary>
    ''' Builds an in-memory STORELOCATOR DataSet with one USER row and binds it at page 0. It then
    ''' calls BindUser, which rebinds the grid from the configured source. Nothing here writes the
    ''' XML file.
    ''' </summary>
    Private Sub CreateXML()
        Dim ds As DataSet = New DataSet("STORELOCATOR")
        Dim dt As DataTable = New DataTable("USER")
        dt.Columns.Add(New DataColumn("USERID"))
        dt.Columns.Add(New DataColumn("USERNAME"))
        dt.Columns.Add(New DataColumn("USERPASSWORD"))
        dt.Columns.Add(New DataColumn("ISACTIVE"))

        Dim drNew As DataRow = dt.NewRow
        ' The placeholder row has user id 1, the id whose delete and status buttons Item_Bound
        ' hides.
        drNew(0) = "1"
        drNew(1) = "No Data"
        drNew(2) = "No Data"
        drNew(3) = "No Data"
        dt.Rows.Add(drNew)
        ds.Tables.Add(dt)
        dgUser.DataSource = ds
        ' Page 0 is set first so a one-row source can bind. The catch tries the same bind again.
        Try
            dgUser.CurrentPageIndex = 0
            dgUser.DataBind()
        Catch ex As Exception
            dgUser.DataBind()
        Finally
            ds.Dispose()
            dt.Dispose()
            drNew = Nothing
        End Try
        BindUser()
    End Sub


    ''' <summary>
    ''' Handles the buttons in the grid rows. The row's user-id label gives the id for a delete, and
    ''' the status label decides the new IsActive flag.
    ''' </summary>
    Public Sub dgUser_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim objUserInfo As Lookup.User = New User
        Dim Lbl As Label
        Dim lblIsActive As Label
        Try
            lblMessage.Text = ""
            ' The labels are found by their template ids. Rows without these labels get Nothing,
            ' so both checks skip them.
            Lbl = CType(e.Item.FindControl("lblIUserID"), Label)
            lblIsActive = CType(e.Item.FindControl("lblIIsActive"), Label)
            If Not Lbl Is Nothing Then
                ' CommandSource is cast to Button. A command raised by any other kind of control
                ' throws, and the catch below reports it.
                If CType(e.CommandSource, Button).ID = "btnIDelete" Then

                    DeleteUser(Lbl.Text)
                End If
            End If

            If Not lblIsActive Is Nothing Then
                If CType(e.CommandSource, Button).ID = "btnIIsActive" Then
                    ' The status toggles: label text "1" sends 0, and any other number sends 1.
                    ' The text is compared to 1 by implicit conversion, so text that is not a
                    ' number throws into the catch.
                    If lblIsActive.Text = 1 Then
                        updateUserIsActive(Lbl.Text, 0)
                    Else
                        updateUserIsActive(Lbl.Text, 1)
                    End If
                End If
            End If

        Catch ex As Exception
            Response.Write("dgUser_ItemCommand-" & ex.Message)
        Finally
            objUserInfo = Nothing
            lblIsActive = Nothing
            Lbl = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Sends the new flag through GarreNex. A return of 1 counts as success and rebinds the grid.
    ''' Any other result shows a failure message and leaves the grid as it is.
    ''' </summary>
    Public Sub updateUserIsActive(ByVal intUserID As Integer, ByVal intIsActive As Integer)
        Dim objUserInfo As Lookup.User = New User
        Dim i As Integer
        Try
            objUserInfo.IsActive = intIsActive
            objUserInfo.UserID = intUserID
            i = GarreNex.updateUserIsActive(objUserInfo)
            If i = 1 Then
                lblMessage.Text = "Status: Is Active update completed."
                BindUser()
            Else
                lblMessage.Text = "Status: Failed to update"
            End If
        Catch ex As Exception
            Response.Write("updateUserIsActive-" & ex.Message)
        Finally
            objUserInfo = Nothing
            i = 0
        End Try
    End Sub

    ''' <summary>
    ''' Removes a user by id, through DelXML for the XML store or GarreNex otherwise. The grid is
    ''' rebound in Finally, even after an error.
    ''' </summary>
    Public Sub DeleteUser(ByVal intUserID As Integer)
        Dim objUserInfo As Lookup.User = New User
        Dim result As Integer
        Try
            lblMessage.Text = ""
            If strConnType = "XML" Then
                DelXML(intUserID)
            Else

                objUserInfo.UserID = intUserID
                result = GarreNex.deleteUser(objUserInfo)
                If result = 1 Then
                    lblMessage.Text = "Status: Delete completed."
                Else
                    lblMessage.Text = "Status: Failed to delete."
                End If
            End If

        Catch ex As Exception
            Response.Write("dgUser_DeleteCommand-" & ex.Message)
        Finally
            objUserInfo = Nothing
            result = 0
            ' Items.Count here still comes from the last bind. If the deleted row was the only one
            ' on a later page, the index steps back first. For example, deleting the single row at
            ' page index 2 rebinds at index 1.
            If dgUser.Items.Count = 1 And dgUser.CurrentPageIndex <> 0 Then
                dgUser.CurrentPageIndex -= 1
            End If
            BindUser()
        End Try
    End Sub
    ''' <summary>
    ''' Both fields must hold non-blank text after trimming. AddUser stores the untrimmed text.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        lblMessage.Text = ""
        If txtUserName.Text.Trim = "" Then
            lblMessage.Text = "User name cannot be empty."
            Exit Sub
        End If

        If txtPassword.Text.Trim = "" Then
            lblMessage.Text = "Password cannot be empty."
            Exit Sub
        End If

        AddUser()

    End Sub

    Private Sub AddUser()
        Dim objUserInfo As Lookup.User = New User
        Dim result As Integer
        Try

            objUserInfo.UserName = txtUserName.Text
            objUserInfo.UserPassword = txtPassword.Text
            ' The selected dropdown value, 1 or 0 from BindIsActive, becomes the new user's
            ' IsActive.
            objUserInfo.IsActive = ddlIsActive.SelectedItem.Value
            result = GarreNex.addUser(objUserInfo)
            If result = 1 Then
                lblMessage.Text = "Status: Add user completed."
                BindUser()
            Else
                lblMessage.Text = "Status: Failed to add user."
            End If

        Catch ex As Exception
            Response.Write("AddUser-" & ex.Message)
        Finally
            objUserInfo = Nothing
            result = 0
        End Try
    End Sub

    ''' <summary>
    ''' Runs for each grid row as it binds. It colors the header, odd and even rows from the
    ''' configuration, then sets the buttons of each data row.
    ''' </summary>
    Public Sub Item_Bound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        Dim lblIsActive As Label
        Dim lblUserID As Label
        Dim btnDelete As Button
        Dim btnIsActive As Button

        Try
            If e.Item.ItemType = ListItemType.Header Then

                ' An empty color keeps the grid's default. Otherwise the HTML color text, such as
                ' "#FFCC00", is converted with ColorTranslator.FromHtml.
                If Not GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("HEADERCOLOR"), True) = "" Then
                    e.Item.BackColor = ColorTranslator.FromHtml(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("HEADERCOLOR"), True))
                End If

            ElseIf e.Item.ItemType = ListItemType.Item Then

                If Not GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("ODDCOLOR"), True) = "" Then
                    e.Item.BackColor = ColorTranslator.FromHtml(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("ODDCOLOR"), True))
                End If

            ElseIf e.Item.ItemType = ListItemType.AlternatingItem Then

                If Not GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("EVENCOLOR"), True) = "" Then
                    e.Item.BackColor = ColorTranslator.FromHtml(GarreNex.DBNull(dsConfiguration.Tables(0).Rows(0)("EVENCOLOR"), True))
                End If
            End If

            If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
                lblIsActive = CType(e.Item.FindControl("lblIIsActive"), Label)
                lblUserID = CType(e.Item.FindControl("lblIUserID"), Label)
                btnDelete = CType(e.Item.FindControl("btnIDelete"), Button)
                btnIsActive = CType(e.Item.FindControl("btnIIsActive"), Button)
                ' User id 1 gets neither the delete nor the status button, so that account can't
                ' be removed or disabled from this grid.
                If lblUserID.Text = 1 Then
                    btnDelete.Visible = False
                    btnIsActive.Visible = False
                End If

                ' The button text names the action the click takes: active rows show Disable and
                ' others show Enable, matching the toggle in dgUser_ItemCommand.
                If lblIsActive.Text = 1 Then
                    btnIsActive.Text = "Disable"
                Else
                    btnIsActive.Text = "Enable"
                End If

            End If

        Catch ex As Exception
            Response.Write("Item_Bound-" & ex.Message)
        Finally
            lblIsActive = Nothing
            lblUserID = Nothing
            btnDelete = Nothing
            btnIsActive = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Turns an IsActive value into display text: "1" gives "Yes" and any other number gives "No".
    ''' The return type is left as Object.
    ''' </summary>
    Public Function ReadIsActive(ByVal strParam As String)
        Try
            If strParam = 1 Then
                ReadIsActive = "Yes"
            Else
                ReadIsActive = "No"
            End If
        Catch ex As Exception
            Response.Write("ReadIsActive-" & ex.Message)
        End Try
    End Function

    Public Sub dgUser_OnItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' Pager items are skipped before FindControl: on Mono it leaves their page links unfindable when they post back.
        If e.Item.ItemType = ListItemType.Pager Then Exit Sub
        Dim btnDelete As Button = CType(e.Item.FindControl("btnIDelete"), Button)
        Try
            ' The onclick confirm returns false when cancelled, which stops the postback so no
            ' delete command is raised. Rows without a delete button leave btnDelete as Nothing,
            ' and the empty catch ignores the exception that follows.
            btnDelete.Attributes.Add("onclick", "return confirm(""Are you sure you want to delete the selected record?"")")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stores the requested page and rebinds. Without the rebind the grid would keep the old page's
    ''' rows.
    ''' </summary>
    Public Sub dsUser_OnPageIndexChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        dgUser.CurrentPageIndex = e.NewPageIndex
        BindUser()
    End Sub
End Class
