' Shows the profile of the web user held in session as read-only labels, with a button that moves
' to the edit page. On the first request Page_Load calls BindWebUser. BindWebUser sends the
' session's WebUserID through the shared GarreNex instance and copies the first returned row's
' columns into the labels, passing each value through GarreNex.DBNull first. Postbacks do not
' fetch again, so the labels keep their earlier text.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.Page
Imports System.Xml.XPath

Partial Class usercontrol
    Inherits System.Web.UI.Page
    Dim GarreNex As New Wellatro.GarreNex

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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then
            Call BindWebUser()
        End If
    End Sub

    Private Sub BindWebUser()
        Dim objRequest As New Wellatro.Lookup.WebUser
        Dim ds As New DataSet
        Try

            objRequest.WebUserID = Session.Item("WebUserID")

            ds = GarreNex.getWebUser(objRequest)

            ' Only row 0 is read, and any further rows the lookup returns are ignored.
            If ds.Tables(0).Rows.Count > 0 Then

                lblEmail.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("WEBUSEREMAIL"), True)
                lblName.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("WEBUSERNAME"), True)
                lblAddress1.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("ADDRESS1"), True)
                lblAddress2.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("ADDRESS2"), True)
                lblCity.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("CITY"), True)
                lblState.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("STATE"), True)
                lblCountry.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("COUNTRY"), True)
                lblTelNo.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("TELNO"), True)
                lblFaxNo.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("FAXNO"), True)
                lblCompany.Text = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("COMPANYNAME"), True)


            Else
                ' A Label renders its Text without encoding, so the anchor markup here appears as
                ' a clickable link.
                lblMessage.Text = "Status: Unable to retrieve User information. Please contact <a href=""mailto:sales@storeadmin.example"">support staff</a>."
            End If
        Catch ex As Exception
            ' Any exception, such as a DataSet with no table 0, is written straight into the
            ' response with the method name as a prefix instead of being rethrown.
            Response.Write("BindWebUser-" + ex.Message)
        Finally
            objRequest = Nothing
            ds.Dispose()

        End Try
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        ' Redirect ends the current request, so nothing after it on this page runs.
        Response.Redirect("userupdate.aspx")
    End Sub
End Class
