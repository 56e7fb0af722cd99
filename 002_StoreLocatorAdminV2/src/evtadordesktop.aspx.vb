''' <summary>
''' Handles a desktop-product order that arrives on the query string: it derives a license key from
''' the buyer's email, mails it using the EVTADORDESKTOP.TXT template, posts account creations to
''' the strAWASURL endpoint according to mode, and finally writes the key to the response. A single
''' GarreNex instance serves ReadTemplate, SendMail and httpPOST. A failed send is reported but does
''' not stop account creation, while any exception skips the remaining steps, including writing the
''' key.
''' </summary>
Public Class evtadordesktop
    Inherits System.Web.UI.Page
    Private GarreNex As New Wellatro.GarreNex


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
        Call ProcessDesktopOrder()
    End Sub

    Private Sub ProcessDesktopOrder()
        ' Email, orderid and name must all be present or the page writes nothing; mode is read
        ' later by CreateAccount.
        If Request.QueryString("email") Is Nothing Or Request.QueryString("orderid") Is Nothing Or Request.QueryString("name") Is Nothing Then
            Exit Sub
        End If
        Dim objEmail As New Wellatro.Lookup.Email
        Try
            '///// collect information from QueryString.
            Dim strName As String = Request.QueryString("name")
            Dim strProduct As String = "EvtaDor Desktop"
            Dim strEmail As String = Request.QueryString("email")
            Dim strOrderID As String = Request.QueryString("orderid")
            Dim strDownloadURL As String = "http://www.vendor.example/download/desktop.zip"
            Dim strUserManual As String = "http://www.vendor.example/download/desktopusermanual.pdf"
            Dim strPassword As String
            ' The email is already known to be non-null here, so the key always hashes the real
            ' address plus the salt.
            Dim strGenerateKey As String = getRegisterKey(strEmail)

            '//get email template and content
            objEmail = GarreNex.ReadTemplate("EVTADORDESKTOP.TXT", objEmail)

            '//replace all marker with real value
            objEmail.Subject = objEmail.Subject.Replace("<PRODUCT>", strProduct)

            objEmail.Body = objEmail.Body.Replace("<NAME>", strName)
            objEmail.Body = objEmail.Body.Replace("<PRODUCT>", strProduct)
            objEmail.Body = objEmail.Body.Replace("<EMAIL>", strEmail)
            objEmail.Body = objEmail.Body.Replace("<PASSWORD>", strPassword)
            objEmail.Body = objEmail.Body.Replace("<DOWNLOADURL>", strDownloadURL)
            objEmail.Body = objEmail.Body.Replace("<USERMANUAL>", strUserManual)
            objEmail.Body = objEmail.Body.Replace("<LICENSEKEY>", strGenerateKey)

            '//send email
            objEmail.Send_To = strEmail
            ' A send that returns False is reported, and the account creation below still runs.
            If Not GarreNex.SendMail(objEmail) Then
                Response.Write("Failed to send email.")
            End If
            CreateAccount()
            ' The key is written last, so it appears only when the mail and account steps raised
            ' no exception.
            Response.Write(strGenerateKey)
        Catch ex As Exception
            Response.Write("EvtaDorDesktop-" & ex.Message)
        Finally
            objEmail = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Unlike GenerateKey on the license page, this does not trim and returns the full 40-character
    ''' uppercase hex SHA1 of the UTF-16 bytes of the input plus the salt.
    ''' </summary>
    Private Function getRegisterKey(ByVal cleanString As String) As String
        cleanString += "YOUR_REGISTER_KEY_SALT"
        Dim BytesSource As Byte() = New System.Text.UnicodeEncoding().GetBytes(cleanString)
        Dim HashTool As Object = System.Security.Cryptography.CryptoConfig.CreateFromName("SHA1")
        Dim ByteSourceText As Byte() = CType(HashTool.ComputeHash(BytesSource), Byte())
        Dim Tmp As String = System.BitConverter.ToString(ByteSourceText).Replace("-", "")
        Return Tmp
    End Function

    Private Sub CreateAccount()
        Dim Acct5 As Integer = 0
        Dim Acct16 As Integer = 0
        Dim Acct18 As Integer = 0
        Dim strAWASURL As String = System.Configuration.ConfigurationManager.AppSettings("strAWASURL")
        Dim strPOSTDATA As String = ""
        Dim myCookieJar As New System.Net.CookieContainer
        Dim strMode As String
        ' The three flags are independent and start at 0; a missing, empty or unrecognised mode
        ' leaves all of them 0, so no account is posted.
        If Request.QueryString("mode") Is Nothing Then
            Acct5 = 0
        ElseIf Request.QueryString("mode") = "" Then
            Acct5 = 0
        Else
            strMode = Request.QueryString("mode").Trim.ToLower

            Select Case strMode
                Case "74b7b"    '	Acct5  = 6 only
                    Acct5 = 6
                Case "39t56"    '	Acct16 = 22 only
                    Acct16 = 22
                Case "1ce39"    '	Acct18 = 24 only
                    Acct18 = 24
                Case "60r5q"    '	Acct5 = 6, Acct16 = 22   
                    Acct5 = 6
                    Acct16 = 22
                Case "43y9k"    '	Acct5 = 6, Acct16 = 22, Acct18 = 24
                    Acct5 = 6
                    Acct16 = 22
                    Acct18 = 24
            End Select

        End If

        Dim strHTML As String

        ' A nonzero Integer counts as True, so each set flag sends its own POST. For example, mode
        ' "60r5q" posts ACCOUNTMODE=6 and then ACCOUNTMODE=22.
        If Acct5 Then
            strPOSTDATA = "EMAIL=" & Request.QueryString("email") & "&NAME=" & Request.QueryString("name") & "&ACCOUNTMODE=6&ORDERID=" & Request.QueryString("orderid")
            ' All the POSTs share one cookie container, so cookies set by an earlier response go
            ' with the later requests; the returned HTML is not inspected.
            strHTML = GarreNex.httpPOST(strAWASURL, strPOSTDATA, myCookieJar)
        End If

        If Acct16 Then
            strPOSTDATA = "EMAIL=" & Request.QueryString("email") & "&NAME=" & Request.QueryString("name") & "&ACCOUNTMODE=22&ORDERID=" & Request.QueryString("orderid")
            strHTML = GarreNex.httpPOST(strAWASURL, strPOSTDATA, myCookieJar)
        End If

        If Acct18 Then
            strPOSTDATA = "EMAIL=" & Request.QueryString("email") & "&NAME=" & Request.QueryString("name") & "&ACCOUNTMODE=24&ORDERID=" & Request.QueryString("orderid")
            strHTML = GarreNex.httpPOST(strAWASURL, strPOSTDATA, myCookieJar)
        End If

        Acct5 = Nothing
        Acct16 = Nothing
        Acct18 = Nothing
        strAWASURL = Nothing
        strPOSTDATA = Nothing
        myCookieJar = Nothing

        strHTML = Nothing
    End Sub
End Class
