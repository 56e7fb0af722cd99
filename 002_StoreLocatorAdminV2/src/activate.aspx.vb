Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data

''' <summary>
''' Activates a web user account in two steps that share state through session: GetWebUser stores
''' the user's ID, name and email in session, and ActivateAccount then checks the key against those
''' stored values. The email and key come either from the query string on the first request or from
''' the form when it is submitted.
''' </summary>
Public Class activate
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtEmail As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtActivationKey As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSubmit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' One helper instance per page, used for the email lookup, the key decryption and the
    ''' activation update.
    ''' </summary>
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

    ''' <summary>
    ''' Only the first request reads the query string, so a postback never runs activation from
    ''' here; submitted values are handled by btnSubmit_Click.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not Page.IsPostBack Then
            'GET VALUES IF WAS REDIRECTED FROM THE EMAIL LINK

            If Not Request.QueryString("email") Is Nothing Then
                txtEmail.Text = Request.QueryString("email")
            End If

            If Not Request.QueryString("key") Is Nothing Then
                txtActivationKey.Text = Request.QueryString("key")
            End If

            ' Activation starts automatically only when both values are present; with just one,
            ' the form is shown prefilled and waits for the user to submit.
            If txtEmail.Text <> "" And txtActivationKey.Text <> "" Then

                ' ActivateAccount reads the user ID and email from session, so it runs only after
                ' GetWebUser has filled them; on failure GetWebUser has already set the message or
                ' written the error.
                If (GetWebUser() = False) Then
                    Exit Sub
                End If

                'GO FOR ACTIVATION
                ActivateAccount()

            End If

        End If
    End Sub

    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        ' Either empty box stops the request before any lookup, so nothing from an earlier attempt
        ' is touched.
        If txtActivationKey.Text = "" Or txtEmail.Text = "" Then
            lblMessage.Text = "Status: Please fill in all the required information."
        Else

            If (GetWebUser() = False) Then
                Exit Sub
            End If

            'GO FOR ACTIVATION
            ActivateAccount()
        End If
    End Sub

    ''' <summary>
    ''' Looks up the account by the trimmed email. It returns True after storing the first matching
    ''' row in session, and False after setting a message when no row matches. It also returns False
    ''' after writing the exception text to the response when an error occurs. The dataset is
    ''' disposed on every path.
    ''' </summary>
    Private Function GetWebUser() As Boolean
        Dim WebUser As New Wellatro.Lookup.WebUser
        Dim ds As New DataSet

        Try
            WebUser.WebUserEmail = txtEmail.Text.Trim

            ds = GarreNex.getWebUser(WebUser)

            ' When several rows match the email, only the first one is used.
            If ds.Tables(0).Rows.Count > 0 Then
                Session("WebUserID") = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("WEBUSERID"), False)
                Session("WebUserName") = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("WEBUSERNAME"), True)
                Session("WebUserEmail") = GarreNex.DBNull(ds.Tables(0).Rows(0).Item("WEBUSEREMAIL"), True)

                Return True
            Else
                lblMessage.Text = "Status: Incorrect email address. Please sign up to access this service."
                Return False
            End If

        Catch ex As Exception
            Response.Write("GetWebUser-" & ex.Message)
            Return False
        Finally
            WebUser = Nothing
            ds.Dispose()
        End Try
    End Function

    Private Sub ActivateAccount()
        Dim WebUser As New Wellatro.Lookup.WebUser
        Dim result As Integer

        Try
            'CHECK ACTIVATION KEY
            If GarreNex.DecryptString128Bit(txtActivationKey.Text.Trim) = Session("WebUserID") & Session("WebUserEmail") Then

                WebUser.IsActive = 1
                WebUser.WebUserID = Session("WebUserID")

                result = GarreNex.updateUserIsActive(WebUser)

                ' Only a result of 1 shows the success message; any other value leaves the label
                ' as it was.
                If result = 1 Then
                    lblMessage.Text = "<font color=""black"">Status: Congratulations! This account has been activated. Please click <a href=""storelocatoradmin.aspx"">here</a> to continue.</font>"
                End If
            Else
                ' A wrong key clears the user that GetWebUser stored, so that user's values are
                ' not left in the session.
                Session("WebUserID") = Nothing
                Session("WebUserName") = Nothing
                Session("WebUserEmail") = Nothing
                lblMessage.Text = "Status: Invalid Activation Key."
            End If
        Catch ex As Exception
            ' Any exception during decryption or the update is reported the same way as a wrong
            ' key and clears the stored user.
            Session("WebUserID") = Nothing
            Session("WebUserName") = Nothing
            Session("WebUserEmail") = Nothing
            lblMessage.Text = "Status: Invalid Activation Key."
        Finally
            WebUser = Nothing
            result = Nothing
        End Try
    End Sub

End Class
