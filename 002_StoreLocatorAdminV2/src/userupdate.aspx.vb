' Lets the signed-in web user view and edit their own profile, keyed by Session("WebUserID"). On
' first load the country list is bound before the user record is read, because selecting the
' stored country needs the list items to exist. Save checks only that the name is filled in, then
' UpdateUser copies every field into a WebUser lookup and hands it to updateWebUser. A return
' value of 1 redirects to usercontrol.aspx, and anything else shows a failure status.
Imports StoreLocatorAdminV2.Wellatro
Imports System.Data
Imports System.Data.SqlClient

Public Class userupdate
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents Header1 As live_Header
    Protected WithEvents Menu1 As live_Menu
    Protected WithEvents lblMessage As System.Web.UI.WebControls.Label
    Protected WithEvents txtName As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAddress1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAddress2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCity As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtState As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlCountry As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtTelNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFaxNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompanyName As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSave As System.Web.UI.WebControls.Button
    Protected WithEvents Footer1 As live_Footer
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Supplies getCountry, getWebUser, updateWebUser and the DBNull helper used for each column.
    ''' </summary>
    Private GarreNex As New GarreNex

#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region "-Page Load & Button-"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loading only on first request keeps the user's typed edits on postback instead of
        ' reloading them from the database.
        If Page.IsPostBack = False Then
            ' Must run before BindUser: setting SelectedValue to a code that is not in the bound
            ' list throws, the Catch handles it, and the phone, fax and company fields are left
            ' blank.
            BindCountry()
            BindUser()
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Name is the only field checked; every other field may be saved empty.
        If txtName.Text = "" Then
            lblMessage.Text = "Status: Please fill in all the required field."
        Else
            UpdateUser()
        End If
    End Sub
#End Region

#Region "-Bind-"
    Private Sub BindUser()
        Dim objWebUserLookup As New Wellatro.Lookup.WebUser
        Dim ds As New DataSet
        Try
            ' If the session value is missing, the lookup is made with whatever the WebUserID
            ' property accepts for Nothing.
            objWebUserLookup.WebUserID = Session("WebUserID")
            ds = GarreNex.getWebUser(objWebUserLookup)
            If ds.Tables(0).Rows.Count > 0 Then
                txtName.Text = GarreNex.DBNull(ds.Tables(0).Rows(0)("WEBUSERNAME"), True)
                txtAddress1.Text = GarreNex.DBNull(ds.Tables(0).Rows(0)("ADDRESS1"), True)
                txtAddress2.Text = GarreNex.DBNull(ds.Tables(0).Rows(0)("ADDRESS2"), True)
                txtCity.Text = GarreNex.DBNull(ds.Tables(0).Rows(0)("CITY"), True)
                txtState.Text = GarreNex.DBNull(ds.Tables(0).Rows(0)("STATE"), True)
                ddlCountry.SelectedValue = GarreNex.DBNull(ds.Tables(0).Rows(0)("COUNTRY"), True)
                txtTelNo.Text = GarreNex.DBNull(ds.Tables(0).Rows(0)("TELNO"), True)
                txtFaxNo.Text = GarreNex.DBNull(ds.Tables(0).Rows(0)("FAXNO"), True)
                txtCompanyName.Text = GarreNex.DBNull(ds.Tables(0).Rows(0)("COMPANYNAME"), True)
            End If
        Catch ex As Exception
            Response.Write("BindCountry-" & ex.Message)
        Finally
            objWebUserLookup = Nothing
            ds = Nothing
        End Try
    End Sub

    Private Sub BindCountry()
        Dim ds As New DataSet
        Try
            ds = GarreNex.getCountry
            ddlCountry.DataSource = ds
            ' COUNTRY_CODE is used as the item value, so a user's stored COUNTRY must hold a code,
            ' not a name, to be reselected.
            ddlCountry.DataTextField = "COUNTRY_NAME"
            ddlCountry.DataValueField = "COUNTRY_CODE"
            ddlCountry.DataBind()
        Catch ex As Exception
            Response.Write("BindCountry-" & ex.Message)
        Finally
            ds = Nothing
        End Try
    End Sub
#End Region

#Region "-Update-"
    Private Sub UpdateUser()
        Dim objWebUserLookup As New Wellatro.Lookup.WebUser
        Dim i As Integer
        Try
            objWebUserLookup.WebUserName = txtName.Text
            objWebUserLookup.Address1 = txtAddress1.Text
            objWebUserLookup.Address2 = txtAddress2.Text
            objWebUserLookup.City = txtCity.Text
            objWebUserLookup.State = txtState.Text
            ' After binding, the list has a selected item whenever it has any items; with an empty
            ' list SelectedItem is Nothing and this line throws into the Catch.
            objWebUserLookup.Country = ddlCountry.SelectedItem.Value
            objWebUserLookup.TelNo = txtTelNo.Text
            objWebUserLookup.FaxNo = txtFaxNo.Text
            objWebUserLookup.CompanyName = txtCompanyName.Text
            objWebUserLookup.WebUserID = Session("WebUserID")
            ' Only a return of exactly 1 counts as success; any other number shows the failure
            ' status and stays on the page.
            i = GarreNex.updateWebUser(objWebUserLookup)
            If i = 1 Then
                Response.Redirect("usercontrol.aspx")
            Else
                lblMessage.Text = "Status: Failed to update user detail."
            End If
        Catch ex As Exception
            Response.Write("UpdateUser-" & ex.Message)
        Finally
            objWebUserLookup = Nothing
            i = Nothing
        End Try
    End Sub
#End Region

End Class
