Imports System.Web.Mail
Imports StoreLocatorAdminV2.Wellatro.Lookup

Partial Class registration
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' One instance per page object, used by every data, template, encryption and mail call below;
    ''' StoreCategories in AddConfiguration is read from the type, not from this instance.
    ''' </summary>
    Private GarreNex As Wellatro.GarreNex = New Wellatro.GarreNex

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
    ''' The country list is bound only on the first request, because rebinding on postback would
    ''' replace the items and lose the visitor's chosen country before btnSubmit_Click reads it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not Page.IsPostBack Then
            Call BindCountry()
        End If
    End Sub

    Private Sub BindCountry()
        Try
            ' The source must expose COUNTRY_NAME and COUNTRY_CODE columns; the code, not the
            ' name, becomes the item value that AddNewWebUser copies into Country.
            Me.ddlCountry.DataSource = GarreNex.getCountry
            Me.ddlCountry.DataTextField = "COUNTRY_NAME"
            Me.ddlCountry.DataValueField = "COUNTRY_CODE"
            Me.ddlCountry.DataBind()
        Catch ex As Exception
            ' Errors are written into the response, not rethrown, so the form still renders, with
            ' an empty country list.
            Response.Write("BindCountry-" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Registration runs as a chain: validate, insert the user, read it back to get its ID into
    ''' session, create its configuration, then mail it. Any step that fails stops the chain and
    ''' leaves its status text on the page. A later failure does not remove the inserted user row,
    ''' so resubmitting the same email is then refused by CheckWebUserExist.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        If CheckVerify() = False Then
            Exit Sub
        End If

        'Add Web User
        If AddNewWebUser() = False Then
            Exit Sub
        End If

        ' GetWebUser swallows its own errors, so an empty WebUserID session value is the only sign
        ' that the lookup failed.
        Call GetWebUser()
        If Session("WebUserID") Is Nothing Then
            Exit Sub
        End If

        'Add Configuration
        If AddConfiguration() = False Then
            Exit Sub
        End If

        'Send mail
        If SendMail() = False Then
            Exit Sub
        End If

        ' Session values are cleared only after the mail is sent, because SendMail reads the ID
        ' and email from session.
        Session("WebUserID") = Nothing
        Session("WebUserName") = Nothing
        Session("WebUserEmail") = Nothing
        Response.Redirect("success.aspx")
    End Sub


    ''' <summary>
    ''' Only empty strings are rejected; a field holding spaces passes. The password match is exact,
    ''' so "abc" and "abc " count as different.
    ''' </summary>
    Private Function CheckVerify() As Boolean

        If txtEmail.Text = "" Or txtConfirmPassword.Text = "" Or txtPassword.Text = "" Or txtName.Text = "" Then
            lblMessage.Text = "Status: Please fill in all the required fields."
            Return False
        End If

        If txtPassword.Text <> txtConfirmPassword.Text Then
            lblMessage.Text = "Status: You have entered two different passwords. Please confirm the password again."
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns True only when addWebUser reports exactly 1; any other result shows the failure
    ''' text. The new account is stored with IsActive 0, and the mail built in SendMail carries an
    ''' activation key.
    ''' </summary>
    Private Function AddNewWebUser() As Boolean
        Dim intResult As Integer
        Dim objWebUser As New Wellatro.Lookup.WebUser

        Try
            ' CheckWebUserExist rethrows lookup errors, so they land in this Catch and are shown
            ' with the "AddNewWebUser-" prefix.
            If CheckWebUserExist() = False Then
                objWebUser.WebUserEmail = txtEmail.Text
                objWebUser.WebUserPassword = txtPassword.Text
                objWebUser.WebUserName = txtName.Text
                objWebUser.Address1 = txtAddress1.Text
                objWebUser.Address2 = txtAddress2.Text
                objWebUser.City = txtCity.Text
                objWebUser.State = txtState.Text
                ' Country keeps its default when no item is selected or the selected value is
                ' empty.
                If ddlCountry.SelectedItem IsNot Nothing AndAlso ddlCountry.SelectedItem.Value <> "" Then objWebUser.Country = ddlCountry.SelectedItem.Value
                objWebUser.TelNo = txtTelNo.Text
                objWebUser.FaxNo = txtFaxNo.Text
                objWebUser.CompanyName = txtCompanyName.Text
                objWebUser.IsActive = 0

                intResult = GarreNex.addWebUser(objWebUser)
                If intResult = 1 Then
                    Return True
                Else
                    lblMessage.Text = "Status: Failed to register your account. Please contact support staff for more information. <A href=""mailto:sales@storelocator.example"">sales@storelocator.example</A>"
                    Return False
                End If
            Else
                lblMessage.Text = "Status: This email address has been registered earlier. Please use another email address."
                Return False
            End If
        Catch ex As Exception
            Response.Write("AddNewWebUser-" & ex.Message)
            Return False
        Finally
            ' Finally runs even after a Return inside the Try; clearing these locals does not
            ' change the value already being returned.
            objWebUser = Nothing
            intResult = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds the account's default display and search settings. UserID comes from session, which
    ''' btnSubmit_Click has checked is set. Unlike AddNewWebUser, only a result of 0 counts as
    ''' failure, so a result of -1 or 2 is treated as success.
    ''' </summary>
    Private Function AddConfiguration() As Boolean
        Dim objConfiguration As New Wellatro.Lookup.Configuration
        Dim intResult As Integer

        Try
            'Prepare the data
            objConfiguration.UserID = Session("WebUserID")
            objConfiguration.Email = txtEmail.Text
            objConfiguration.Name = txtCompanyName.Text
            objConfiguration.Active = 1
            objConfiguration.AdminMaxRecord = 50
            objConfiguration.DefaultMaxRecord = 50
            objConfiguration.DefaultRadius = 50
            objConfiguration.DistanceHeader = "Distance"
            objConfiguration.Email = txtEmail.Text
            objConfiguration.EnableAddress1 = 1
            objConfiguration.EnableAddress2 = 1
            objConfiguration.EnableCity = 1
            objConfiguration.EnableCountry = 1
            objConfiguration.EnableCustom1 = ""
            objConfiguration.EnableCustom2 = ""
            objConfiguration.EnableCustom3 = ""
            objConfiguration.EnableCustom4 = ""
            objConfiguration.EnableCustom5 = ""
            objConfiguration.EnableEmail = 1
            objConfiguration.EnableFaxNo = 1
            objConfiguration.EnableName = 1
            objConfiguration.EnableState = 1
            objConfiguration.EnableTelNo = 1
            objConfiguration.EnableWebSite = 1
            objConfiguration.EnableZipCode = 1
            objConfiguration.EvenColor = "#F2FAFA"
            objConfiguration.FrontEndMaxRecord = 10
            objConfiguration.HeaderColor = "#C1DAD7"
            objConfiguration.HeadingText = "Store Locator"
            objConfiguration.MapText = "Show Map"
            objConfiguration.Measurement = "miles"
            objConfiguration.Name = txtCompanyName.Text
            objConfiguration.NewPage = 1
            objConfiguration.OddColor = "#F2FAFA"
            objConfiguration.ShowMap = 1
            objConfiguration.StoreHeader = "Store"
            objConfiguration.MapQuest = "www.mapquest.com/maps/map.adp"
            objConfiguration.GoogleMap = "map.google.com/"
            objConfiguration.YahooMap = "maps.yahoo.com/maps_result"
            ' EnableCategories is set to 0 only when the shared flag is True; otherwise it keeps
            ' the value the Configuration object starts with.
            If Wellatro.GarreNex.StoreCategories = True Then objConfiguration.EnableCategories = 0

            intResult = GarreNex.addConfiguration(objConfiguration)
            If (intResult = 0) Then
                lblMessage.Text = "Status: Failed to add configuration information. Please contact our support staff."
                Return False
            End If
            Return True
        Catch ex As Exception
            Response.Write("AddConfiguration-" + ex.Message)
            Return False
        Finally
            objConfiguration = Nothing
            intResult = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Looks the user up by the submitted email and copies only the first matching row into
    ''' session. Errors are written out and swallowed, so the caller learns of failure only from the
    ''' session values.
    ''' </summary>
    Private Sub GetWebUser()
        Dim objWebUser As New Wellatro.Lookup.WebUser
        Dim objDs As New DataSet

        Try
            objWebUser.WebUserEmail = txtEmail.Text
            objDs = GarreNex.getWebUser(objWebUser)
            If objDs.Tables(0).Rows.Count > 0 Then
                Session("WebUserID") = GarreNex.DBNull(objDs.Tables(0).Rows(0)("WEBUSERID"), False)
                Session("WebUserName") = GarreNex.DBNull(objDs.Tables(0).Rows(0)("WEBUSERNAME"), True)
                Session("WebUserEmail") = GarreNex.DBNull(objDs.Tables(0).Rows(0)("WEBUSEREMAIL"), True)
            End If
        Catch ex As Exception
            Response.Write("GetUserID-" & ex.Message)
        Finally
            objWebUser = Nothing
            objDs.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when at least one row matches the email. Throw rethrows the original exception
    ''' with its stack intact, and Finally still disposes the DataSet.
    ''' </summary>
    Private Function CheckWebUserExist() As Boolean
        Dim objDS As New DataSet
        Dim objWebUser As New Wellatro.Lookup.WebUser

        Try
            objWebUser.WebUserEmail = txtEmail.Text
            objDS = GarreNex.getWebUser(objWebUser)
            If objDS.Tables(0).Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception

            Throw

        Finally
            objDS.Dispose()
            objWebUser = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Loads the NEW_REGISTRATION.TXT template into the Email object and fills its placeholders one
    ''' by one. Send_To comes from the session email, which was read back from the stored row, not
    ''' from the text box.
    ''' </summary>
    Private Function SendMail() As Boolean
        Dim NEW_MAIL As New Wellatro.Lookup.Email

        Try
            NEW_MAIL = GarreNex.ReadTemplate("NEW_REGISTRATION.TXT", NEW_MAIL)
            NEW_MAIL.Send_To = Session("WebUserEmail")
            NEW_MAIL.Body = CStr(NEW_MAIL.Body).Replace("<LOGINID>", txtEmail.Text)
            NEW_MAIL.Body = CStr(NEW_MAIL.Body).Replace("<NAME>", txtName.Text)
            ' The password the user chose is not sent by mail.
            NEW_MAIL.Body = CStr(NEW_MAIL.Body).Replace("<PASSWORD>", "********")
            NEW_MAIL.Body = CStr(NEW_MAIL.Body).Replace("<ACTIVATEKEY>", GarreNex.EncryptString128Bit(Session("WebUserID") & Session("WebUserEmail")))
            NEW_MAIL.Body = CStr(NEW_MAIL.Body).Replace("<ACTIVATEKEY1>", System.Web.HttpUtility.UrlEncode(GarreNex.EncryptString128Bit(Session("WebUserID") & Session("WebUserEmail"))))
            NEW_MAIL.Body = CStr(NEW_MAIL.Body).Replace("<PASSWORD>", "********")
            NEW_MAIL.Body = CStr(NEW_MAIL.Body).Replace("<EMAIL>", System.Web.HttpUtility.UrlDecode(Session("WebUserEmail")))

            ' The function's result is whatever GarreNex.SendMail returns, so a False there stops
            ' btnSubmit_Click before the redirect.
            SendMail = GarreNex.SendMail(NEW_MAIL)

        Catch ex As Exception
            Response.Write("SendEmail-" & ex.Message)
            SendMail = False
        Finally
            NEW_MAIL = Nothing
        End Try
    End Function

End Class
