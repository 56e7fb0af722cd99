' Shows store counts for the signed-in user on the first request of the page. Page_Load uses the
' application-wide Live flag to set the panel's visibility and pick which session name to show,
' then calls BindStore. BindStore reads the same flag to choose the user ID, fetches the store
' rows through the shared GarreNex instance and fills four count labels. Postbacks skip both
' steps, so the labels keep their earlier text through view state.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.Page
Imports System.Xml.XPath

Partial Class live_StoreLocatorAdmin
    Inherits Page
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
            If Application.Item("Live") = True Then
                pnlLive.Visible = True
                lblUserName.Text = Session.Item("WebUserName")
            Else
                pnlLive.Visible = False
                lblUserName.Text = Session.Item("UserName")
            End If
            BindStore()
        End If
    End Sub

    Private Sub BindStore()
        Dim objRequest As New Wellatro.Lookup.Store
        Dim ds As New DataSet
        Dim dr() As DataRow

        Try
            If Application.Item("Live") = True Then
                objRequest.UserID = Session.Item("WebUserID")
            Else
                ' Outside live mode every request is made as user 1, whoever is signed in.
                objRequest.UserID = 1
            End If

            ds = GarreNex.getStore(objRequest)
            If ds.Tables(0).Rows.Count > 0 Then

                lblTotalStore.Text = ds.Tables(0).Rows.Count
                ' Select filters the table already in memory, so a row counts as visible or hidden
                ' only if HIDDEN is exactly 0 or 1. Visible plus hidden can therefore be less than
                ' the total: five rows with HIDDEN 0, 0, 0, 1 and null give 5, 3 and 1.
                dr = ds.Tables(0).Select("HIDDEN = 0")
                lblVisibleStore.Text = dr.Length
                dr = ds.Tables(0).Select("HIDDEN = 1")
                lblHiddenStore.Text = dr.Length
                dr = ds.Tables(0).Select("PREFERRED = 1")
                lblPreferredStore.Text = dr.Length

            Else
                lblTotalStore.Text = 0
                lblVisibleStore.Text = 0
                lblHiddenStore.Text = 0
                lblPreferredStore.Text = 0
            End If
        Catch ex As Exception
            Response.Write("BindStore-" + ex.Message)
        Finally
            objRequest = Nothing
            ds.Dispose()
            dr = Nothing

        End Try
    End Sub
End Class
