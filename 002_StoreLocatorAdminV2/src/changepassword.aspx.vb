Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

''' <summary>
''' Changes a password once two text boxes match. The application-level "Live" flag decides whether
''' the session's web user or a user chosen by the "id" query value is updated.
''' </summary>
Public Class live_changepassword
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtPassword As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPasswordAgain As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSubmit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Dim GarreNex As New Wellatro.GarreNex

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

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
        'Put user code to initialize the page here
    End Sub

    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        ' The label is cleared first so each submit shows only its own outcome. The checks run in
        ' order (first box empty, second box empty, then mismatch), and ChangePassword is called
        ' only when all of them pass.
        lblMessage.Text = ""

        If txtPassword.Text = "" Then
            lblMessage.Text = "Status: Password cannot be empty."
        ElseIf txtPasswordAgain.Text = "" Then
            lblMessage.Text = "Status: Please fill in your password again."
        ElseIf txtPassword.Text <> txtPasswordAgain.Text Then
            lblMessage.Text = "Status: Please re-enter your new password."
        Else
            ChangePassword()
        End If
    End Sub

    ''' <summary>
    ''' When Application("Live") is True, the web user whose ID is in Session("WebUserID") is
    ''' updated; otherwise the user whose ID comes from the "id" query value is updated. The new
    ''' password is taken from the text box untrimmed.
    ''' </summary>
    Private Sub ChangePassword()
        Dim WebUser As New Wellatro.Lookup.WebUser
        Dim User As New Wellatro.Lookup.User
        Dim result As Integer

        Try
            If Application("Live") = True Then
                WebUser.WebUserPassword = txtPassword.Text
                WebUser.WebUserID = Session("WebUserID")
                result = GarreNex.updateWebUserPassword(WebUser)
            Else
                User.UserPassword = txtPassword.Text
                User.UserID = Request.QueryString("id")
                ' Only a signed-in administrator changes an administrator's password.
                If Session("UserID") IsNot Nothing Then result = GarreNex.updateUserPassword(User)
            End If

            ' result starts at 0, so when no update is attempted because no one is signed in, the
            ' failure message is shown too.
            If result = 1 Then
                lblMessage.Text = "<font color=""black"">Status: Password changed.</font>"
            Else
                lblMessage.Text = "Status: Failed to change password. Please try again."
            End If
        Catch ex As Exception
            ' On an exception the text is written to the response and the label stays empty,
            ' because btnSubmit_Click cleared it before calling this method.
            Response.Write("ChangePassword-" & ex.Message)
        Finally
            WebUser = Nothing
            result = Nothing
            User = Nothing
        End Try
    End Sub

End Class
