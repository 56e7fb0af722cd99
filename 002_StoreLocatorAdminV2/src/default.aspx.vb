' Serves the admin sign-in page in one of two modes, chosen by the application-level "Live" flag.
' On the first request, Page_Load warns about missing connection settings, then either shows the
' statistics panel (filled by BindStatistic from two GarreNex counts) or hides it. The submit
' button checks that both boxes are filled and, by the same flag, runs LoginLive against web users
' or Login against single-company users. A successful sign-in stores the user's identity and the
' configuration returned by GarreNex.getConfiguration in Session, then redirects to
' storelocatoradmin.aspx.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.SessionState
Imports System.Data
Imports StoreLocatorAdminV2.Wellatro
Imports StoreLocatorAdminV2.Wellatro.Lookup
Imports System.Web.Configuration
Imports System.Configuration
Public Class live_default
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblName As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' In live mode this box holds an email; otherwise it holds a user name, and Page_Load switches
    ''' lblName's caption to match.
    ''' </summary>
    Protected WithEvents txtEmail As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPassword As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSubmit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents pnlLive As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblTotalUserStore As Global.System.Web.UI.WebControls.Label
    Protected WithEvents imgBanner As Global.System.Web.UI.HtmlControls.HtmlImage
    Protected WithEvents pnlStatistic As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Footer1 As Global.StoreLocatorAdminV2.live_Footer
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' This one GarreNex instance serves every data call on the page: the counts, the user lookups
    ''' and the configuration.
    ''' </summary>
    Dim GarreNex As New Wellatro.GarreNex

    ''' <summary>
    ''' Typed views of the current context's profile and application instance; the casts throw if
    ''' the runtime types differ.
    ''' </summary>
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
        ' Mode setup runs only on the first request; on postbacks the panels' visibility and
        ' lblName's text come back from view state instead of being set again.
        If Page.IsPostBack = False Then
            CheckWebConfig()
            ' Live mode shows both panels and asks for an email; any other flag value hides both
            ' panels and asks for a name.
            If Application("Live") = True Then
                pnlStatistic.Visible = True
                pnlLive.Visible = True
                lblName.Text = "Email"
                BindStatistic()
            Else
                pnlStatistic.Visible = False
                pnlLive.Visible = False
                lblName.Text = "Name"
            End If
        End If
    End Sub

    Private Sub BindStatistic()
        Dim sds As New System.Data.DataSet
        Dim objStoreUser As New Wellatro.Lookup.WebUser
        Dim objStore As New Wellatro.Lookup.Store
        Dim CountUser As Integer

        Dim iStoreCount As Integer

        Try
            ' Both counts are requested with newly created lookup objects that have no fields set.
            sds = GarreNex.getWebUserCount(objStoreUser)

            ' If the count query returns no rows, CountUser stays 0 and the sentence is still
            ' shown.
            If sds.Tables(0).Rows.Count > 0 Then
                CountUser = GarreNex.DBNull(sds.Tables(0).Rows(0)("RECORD_COUNT"), False)
            End If

            sds = GarreNex.getStoreCount(objStore)

            If sds.Tables(0).Rows.Count > 0 Then
                ' Store counts are summed over the first column of every row, so result rows of 3
                ' and 5 report 8 unique stores.
                For iLoop As Integer = 0 To sds.Tables(0).Rows.Count - 1
                    iStoreCount = iStoreCount + GarreNex.DBNull(sds.Tables(0).Rows(iLoop)(0), False)
                Next
            End If

            lblTotalUserStore.Text = "The EvtaDor Store Locator Live is currently supporting <strong>" & CountUser & "</strong> companies and <strong>" & iStoreCount & "</strong> unique stores."

        Catch ex As Exception
            ' Any failure is written raw into the response, prefixed with this method's name, and
            ' the label keeps its markup text.
            Response.Write("BindStatistic-" & ex.Message)
        Finally
            sds.Dispose()
            objStoreUser = Nothing
            objStore = Nothing
            CountUser = Nothing
            iStoreCount = Nothing
        End Try
    End Sub

    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        ' Clearing first stops a status from an earlier postback from showing beside the new
        ' outcome.
        lblMessage.Text = ""

        ' The empty checks run before any database call, and the first empty box wins: with both
        ' blank, only the user-name message appears.
        If txtEmail.Text = "" Then
            lblMessage.Text = "Status: User Name cannot be empty."
            Exit Sub
        End If

        If txtPassword.Text = "" Then
            lblMessage.Text = "Status: Password cannot be empty."
            Exit Sub
        End If

        ' The same application flag that Page_Load used picks the login path, so the form's
        ' meaning matches the caption shown.
        If Application("Live") = True Then
            LoginLive()
        Else
            Login()
        End If
    End Sub

    Private Sub LoginLive()
        Dim objWebUser As New Wellatro.Lookup.WebUser
        Dim sd As New System.Data.DataSet
        Try
            objWebUser.WebUserEmail = txtEmail.Text
            objWebUser.WebUserPassword = txtPassword.Text
            ' Email and password both go to getWebUser; any returned row counts as a match, and
            ' only the first row is read.
            sd = GarreNex.getWebUser(objWebUser)

            If sd.Tables(0).Rows.Count > 0 Then
                ' ISACTIVE must equal 1; an account that is found but inactive is sent to
                ' activate.aspx instead of being signed in.
                If GarreNex.DBNull(sd.Tables(0).Rows(0)("ISACTIVE"), False) = 1 Then
                    Session("WebUserEmail") = txtEmail.Text
                    Session("WebUserName") = GarreNex.DBNull(sd.Tables(0).Rows(0)("WEBUSERNAME"), True)
                    Session("WebUserID") = GarreNex.DBNull(sd.Tables(0).Rows(0)("WEBUSERID"), False)
                    ' StoreLimit is stored only for hosted accounts. Single-company sign-in sets
                    ' only UserName, UserID and Configuration.
                    Session("StoreLimit") = GarreNex.DBNull(sd.Tables(0).Rows(0)("STORELIMIT"), False)
                    ' WebUserID must already be in Session here, because the configuration lookup
                    ' reads it back from there.
                    Session("Configuration") = GarreNex.getConfiguration(New Wellatro.Lookup.Configuration With {.UserID = Session("WebUserID")})
                    Response.Redirect("storelocatoradmin.aspx")
                Else
                    Response.Redirect("activate.aspx")
                End If
            Else
                ' No row covers both a wrong email and a wrong password, so both get the same
                ' message.
                lblMessage.Text = "Status: Invalid user name or password."
            End If

        Catch ex As Exception
            Dim strError As String
            strError = ex.GetType.FullName
            ' The type name is compared exactly, so only OdbcException itself gets the
            ' configuration hint; any other exception text is written into the response.
            If strError = "System.Data.Odbc.OdbcException" Then
                lblMessage.Text = "Status: Unable to connect to the database. The database path might be incorrect. Please configure the database path at web.config."
            Else
                Response.Write("Login-" & ex.Message)
            End If
        Finally
            objWebUser = Nothing
            sd.Dispose()
        End Try
    End Sub

    Private Sub Login()
        Dim objUser As New Wellatro.Lookup.User
        Dim sd As New System.Data.DataSet
        Try
            objUser.UserName = txtEmail.Text
            objUser.UserPassword = txtPassword.Text
            ' Here the box's text is looked up as a user name rather than an email.
            sd = GarreNex.getUser(objUser)

            If sd.Tables(0).Rows.Count > 0 Then
                ' Unlike the live path, an inactive account gets the same message as a wrong
                ' password, so the two cannot be told apart on screen.
                If GarreNex.DBNull(sd.Tables(0).Rows(0)("ISACTIVE"), False) = 1 Then
                    Session("UserName") = GarreNex.DBNull(sd.Tables(0).Rows(0)("USERNAME"), True)
                    Session("UserID") = GarreNex.DBNull(sd.Tables(0).Rows(0)("USERID"), False)
                    ' Configuration is loaded for UserID 1 whatever user signed in.
                    Session("Configuration") = GarreNex.getConfiguration(New Wellatro.Lookup.Configuration With {.UserID = 1})
                    Response.Redirect("storelocatoradmin.aspx")
                Else
                    lblMessage.Text = "Status: Invalid user name or password."
                End If
            Else
                lblMessage.Text = "Status: Invalid user name or password."
            End If

        Catch ex As Exception
            Dim strError As String
            strError = ex.GetType.FullName
            If strError = "System.Data.Odbc.OdbcException" Then
                lblMessage.Text = "Status: Unable to connect to the database. The database path might be incorrect. Please configure the database path at web.config."
            Else
                Response.Write("Login-" & ex.Message)
            End If
        Finally
            objUser = Nothing
            sd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Only reports: each missing setting writes a red warning at the top of the response, and the
    ''' page goes on loading regardless.
    ''' </summary>
    Private Sub CheckWebConfig()
        Try
            ' In VB, comparing a string to Nothing is also true for an empty string, so a blank
            ' value counts as missing; the early exit also keeps ToLower from being called on
            ' Nothing below.
            If System.Configuration.ConfigurationManager.AppSettings("strConnType") = Nothing Then
                Response.Write("<font color=""red"">StrConnType is missing at Web.config</font><br>")
                Exit Sub
            End If

            ' The type is matched case-insensitively, so "Access" and "ACCESS" both check the
            ' Access keys; a value other than access, mysql or mssql produces no warning at all.
            If System.Configuration.ConfigurationManager.AppSettings("strConnType").ToLower = "access" Then
                If System.Configuration.ConfigurationManager.AppSettings("strConnStoreLocatorAccess") = Nothing Then
                    Response.Write("<font color=""red"">strConnStoreLocatorAccess is missing at Web.config</font><br>")
                End If

                If System.Configuration.ConfigurationManager.AppSettings("StrConnEvtaDorAccess") = Nothing Then
                    Response.Write("<font color=""red"">strConnEvtaDorAccess is missing at Web.config</font><br>")
                End If
            End If

            If System.Configuration.ConfigurationManager.AppSettings("strConnType").ToLower = "mysql" Then
                If System.Configuration.ConfigurationManager.AppSettings("strConnStoreLocatorMySQL") = Nothing Then
                    Response.Write("<font color=""red"">strConnStoreLocatorMySQL is missing at Web.config</font><br>")
                End If

                If System.Configuration.ConfigurationManager.AppSettings("StrConnEvtaDorMySQL") = Nothing Then
                    Response.Write("<font color=""red"">strConnEvtaDorMySQL is missing at Web.config</font><br>")
                End If
            End If

            If System.Configuration.ConfigurationManager.AppSettings("strConnType").ToLower = "mssql" Then
                If System.Configuration.ConfigurationManager.AppSettings("strConnStoreLocatorMsSQL") = Nothing Then
                    Response.Write("<font color=""red"">strConnStoreLocatorMsSQL is missing at Web.config</font><br>")
                End If

                If System.Configuration.ConfigurationManager.AppSettings("strConnEvtaDorMsSQL") = Nothing Then
                    Response.Write("<font color=""red"">strConnEvtaDorMsSQL is missing at Web.config</font><br>")
                End If
            End If
        Catch ex As Exception
            ' Errors while reading configuration are written out with this method's name instead
            ' of stopping the page.
            Response.Write("CheckWebConfig-" & ex.Message)
        End Try
    End Sub


End Class
