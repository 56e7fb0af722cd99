Imports System.Web

Public Class logout
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Sets each key to Nothing instead of abandoning the session, so other session values remain;
    ''' any sign-in key not listed here survives sign-out.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Session("WebUserEmail") = Nothing
        Session("WebUserName") = Nothing
        Session("WebUserID") = Nothing
        Session("UserID") = Nothing
        Session("UserName") = Nothing
    End Sub

End Class
