Imports StoreLocator

Public Class License
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' One instance per page request, used for ReadTemplate and SendMail; password generation goes
    ''' through the type itself instead.
    ''' </summary>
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

    ''' <summary>
    ''' Every request runs the whole license workflow; nothing is rendered except the text written
    ''' by LicenseGenerate and its helpers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call LicenseGenerate()
    End Sub

    ''' <summary>
    ''' Flow: read the query string, generate an 8-character password, insert the account with a
    ''' one-year expiry, then mail the buyer with the key file attached. Any exception, including
    ''' one rethrown by addUser, ends up as "LicenseGenerate-" plus the message in the response.
    ''' </summary>
    Private Sub LicenseGenerate()

        Try
            ' All three of email, orderid and name must be present or the page writes nothing;
            ' compname and mode are optional.
            If Request.QueryString("email") Is Nothing Or Request.QueryString("orderid") Is Nothing Or Request.QueryString("name") Is Nothing Then
                Exit Sub
            End If

            '///// collect information from QueryString.
            Dim strName As String
            Dim strEmail As String
            Dim strMode As String
            Dim strAccMode As String
            Dim strOrderID As String
            Dim strCompanyName As String
            Dim strPassword As String

            '//get name
            strName = Request.QueryString("name")

            '//get email
            strEmail = Request.QueryString("email")

            '//get account mode
            If Request.QueryString("mode") Is Nothing Then
                strAccMode = "110"
            ElseIf Request.QueryString("mode") = "" Then
                strAccMode = "110"
            Else
                strMode = Request.QueryString("mode").Trim.ToLower

                Select Case strMode
                    Case "1y833"   '//Standard    
                        strAccMode = "110"
                    Case "x571g"   '//Professional
                        strAccMode = "111"
                    Case "9h6k5"   '//Enterprise
                        strAccMode = "112"

                End Select

            End If

            '//get order id
            strOrderID = Request.QueryString("orderid")

            '//get company name
            strCompanyName = Request.QueryString("compname")

            '// and generate password
            strPassword = Wellatro.GarreNex.Generate(8)
            ' The password reaches the response before the insert, so it is written even when
            ' storing the account or sending the mail later fails.
            Response.Write(strPassword)

            Dim dateNow As Date
            Dim dateExpired As Date
            Dim strExpired As String
            ' The expiry is one year from the server's local time. AddYears turns 29 February into
            ' 28 February, and "/" in the format is replaced by the current culture's date
            ' separator.
            dateNow = Now()
            dateExpired = dateNow.AddYears(1)
            strExpired = dateExpired.ToString("MM/dd/yyyy")

            '///// insert user information to db
            Dim intResult As Integer = addUser(strEmail, strPassword, strAccMode, strExpired, strOrderID)
            ' ExecuteNonQuery reports rows affected, so 0 means no row was inserted and no mail is
            ' sent.
            If intResult = 0 Then
                Response.Write("Failed to add user.")
                Exit Sub
            End If

            '///// send an email to buyer
            Dim strProduct As String
            Dim strDownloadURL As String

            ' When strAccMode matches none of these cases, strProduct and strDownloadURL stay
            ' Nothing, and SendEmail's Replace calls then strip those markers.
            Select Case strAccMode
                Case "131"
                    strProduct = "EvtaDor(TM) US Store Locator ZIP Code Database - One Year Subscription"
                    strDownloadURL = "http://www.vendor.example/download.asp?file=131"
                Case "132"
                    strProduct = "EvtaDor(TM) Canada Store Locator Postal Code Database - One Year Subscription"
                    strDownloadURL = "http://www.vendor.example/download.asp?file=132"
                Case "133"
                    strProduct = "EvtaDor(TM) US and Canada Store Locator ZIP Code Database - One Year Subscription"
                    strDownloadURL = "http://www.vendor.example/download.asp?file=133"
            End Select

            Dim strComponentURL As String = "http://www.vendor.example/samples/Store_Locator_Dot_Net.ZIP"
            Dim strComponentFileName As String = "EvtaDor_Store_Locator_Dot_Net.ZIP"
            Dim strUserManual As String = "http://www.vendor.example/docs/Store_Locator_Dot_Net.PDF"
            ' SendEmail's Boolean result is discarded; its failures show only as text it writes to
            ' the response.
            Call SendEmail(strName, strProduct, strEmail, strPassword, strDownloadURL, strExpired, strComponentURL, strComponentFileName, strCompanyName, strUserManual)

        Catch ex As Exception
            Response.Write("LicenseGenerate-" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the STORELOCATOR.TXT template by plain marker replacement, then addresses the mail to
    ''' the buyer. It attaches the key file when one could be written and returns SendMail's result,
    ''' or False after writing "SendEmail-" and the error.
    ''' </summary>
    Private Function SendEmail(ByVal strName As String, ByVal strProduct As String, ByVal strEmail As String, ByVal strPassword As String, ByVal strDownloadURL As String, ByVal strExpired As String, ByVal strComponentURL As String, ByVal strComponentFileName As String, ByVal strCompanyName As String, ByVal strUserManual As String) As Boolean
        Dim objEmail As New Wellatro.Lookup.Email
        Try
            '//get email template and content
            objEmail = GarreNex.ReadTemplate("STORELOCATOR.TXT", objEmail)

            '//replace all marker with real value
            objEmail.Subject = objEmail.Subject.Replace("<PRODUCT>", strProduct)

            ' Each marker is replaced everywhere it occurs in the body; a marker the template
            ' lacks is simply ignored.
            objEmail.Body = objEmail.Body.Replace("<NAME>", strName)
            objEmail.Body = objEmail.Body.Replace("<PRODUCT>", strProduct)
            objEmail.Body = objEmail.Body.Replace("<EMAIL>", strEmail)
            objEmail.Body = objEmail.Body.Replace("<PASSWORD>", strPassword)
            objEmail.Body = objEmail.Body.Replace("<DOWNLOADURL>", strDownloadURL)
            objEmail.Body = objEmail.Body.Replace("<EXPIRED>", strExpired)
            objEmail.Body = objEmail.Body.Replace("<COMPONENTURL>", strComponentURL)
            objEmail.Body = objEmail.Body.Replace("<COMPONENTFILENAME>", strComponentFileName)
            objEmail.Body = objEmail.Body.Replace("<USERMANUAL>", strUserManual)

            '//send email
            Dim strPath As String
            objEmail.Send_To = strEmail

            ' An empty path means the key file could not be written, and the mail then goes
            ' without an attachment.
            strPath = getAttachmentPath(strEmail, strCompanyName)
            If strPath <> "" Then
                objEmail.Attachment_Path = strPath
            End If


            ' The call order matters: getAttachmentPath must rewrite the key file before SendMail
            ' reads it as the attachment.
            Return GarreNex.SendMail(objEmail)
        Catch ex As Exception
            Response.Write("SendEmail-" & ex.Message)
            Return False
        Finally
            objEmail = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes one fixed file, License\License.key under the application base directory, overwriting
    ''' it on every call. It holds the email line, the company line and the key with no trailing
    ''' newline, and returns its path, or "" after writing "getAttachmentPath-" and the error.
    ''' </summary>
    Private Function getAttachmentPath(ByVal strEmail As String, ByVal strCompanyName As String)
        Try
            Dim w As System.IO.StreamWriter
            ' CreateText creates the file or truncates an existing one; a missing License folder
            ' throws, which leads to the "" return.
            w = System.IO.File.CreateText(System.AppDomain.CurrentDomain.BaseDirectory & "License\License.key")
            If strEmail <> "" Then w.WriteLine(strEmail)
            If strCompanyName <> "" Then w.WriteLine(strCompanyName)
            ' The key hashes the same email and company text written above, concatenated with no
            ' separator; a Nothing company name becomes "" through &.
            Dim strKey As String = GenerateKey(strEmail & strCompanyName)
            If strKey <> "" Then w.Write(strKey)
            w.Close()

            Return System.AppDomain.CurrentDomain.BaseDirectory & "License\License.key"
        Catch ex As Exception
            Response.Write("getAttachmentPath-" & ex.Message)
            Return ""
        Finally
            Dim w As System.IO.StreamWriter = Nothing
            Dim strKey As String = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Trims the input, appends the salt and hashes its UTF-16 bytes with SHA1. It then keeps the
    ''' first 16 of the 40 hex digits as four dash-separated groups, so a hash beginning
    ''' 0123456789ABCDEF gives 0123-4567-89AB-CDEF.
    ''' </summary>
    Private Shared Function GenerateKey(ByVal cleanString As String)
        '*******************************************
        ' Remove any extra spaces
        cleanString = cleanString.Trim

        ' Mix part of the clean string with this key
        ' This string is transportable and specific to the single-pack components
        Dim keyGenString As String = "YOUR_KEYGEN_SALT"

        ' Using SHA1 algorithm to generate the register key
        Dim BytesSource As Byte() = New System.Text.UnicodeEncoding().GetBytes(cleanString & keyGenString)
        ' CreateFromName returns Object, so ComputeHash is a late-bound call. SHA1 always yields
        ' 20 bytes, which become 40 uppercase hex characters, so the substrings below stay in
        ' range.
        Dim HashTool As Object = System.Security.Cryptography.CryptoConfig.CreateFromName("SHA1")
        Dim ByteSourceText As Byte() = CType(HashTool.ComputeHash(BytesSource), Byte())

        ' Translate byte array to hexadecimal string
        Dim Tmp As String = System.BitConverter.ToString(ByteSourceText).Replace("-", "")

        '/ Reformat the hexadecimal string
        Dim KeyGen As String = Tmp.Substring(0, 4) & "-" & Tmp.Substring(4, 4) & "-" & Tmp.Substring(8, 4) & "-" & Tmp.Substring(12, 4)

        keyGenString = Nothing
        BytesSource = Nothing
        ByteSourceText = Nothing
        Tmp = Nothing

        '*******************************************
        ' Return the resulting register key
        Return KeyGen
    End Function

    ''' <summary>
    ''' Inserts one Accounts row through ODBC and returns the rows affected, with no declared type,
    ''' so the result is an Object.
    ''' </summary>
    Private Function addUser(ByVal strEmail As String, _
                         ByVal strPassword As String, _
                         ByVal strAccMode As String, _
                         ByVal strExpired As String, ByVal strOrderID As String)

        ' The connection string comes from the strStoreLocatorAccount app setting.
        Dim strConnString As String = System.Configuration.ConfigurationManager.AppSettings.Item("strStoreLocatorAccount")
        Dim strSQLString As String

        strSQLString = " INSERT INTO Accounts ("
        strSQLString += " accountNAME, "
        strSQLString += " accountPASS, "
        strSQLString += " accountMODE, "
        strSQLString += " accountEXPIRED, "
        strSQLString += " accountORDERID "
        strSQLString += " ) VALUES ( "
        ' ODBC uses positional ? markers, so the parameter names below are ignored, and the
        ' AddWithValue calls must stay in the same order as the column list.
        strSQLString += "?,"
        strSQLString += "?,"
        strSQLString += "?,"
        strSQLString += "?,"
        strSQLString += "?)"

        Dim objOdbcConn As System.Data.Odbc.OdbcConnection = Nothing
        Dim objCmd As System.Data.Odbc.OdbcCommand
        Dim intResult As Integer
        Try
            objOdbcConn = New System.Data.Odbc.OdbcConnection(strConnString)
            objOdbcConn.Open()
            objCmd = New System.Data.Odbc.OdbcCommand(strSQLString, objOdbcConn)
            ' If(x, "") turns a Nothing value into an empty string, so an unknown mode is stored
            ' as "".
            objCmd.Parameters.AddWithValue("@accountNAME", If(strEmail, ""))
            objCmd.Parameters.AddWithValue("@accountPASS", If(strPassword, ""))
            objCmd.Parameters.AddWithValue("@accountMODE", If(strAccMode, ""))
            objCmd.Parameters.AddWithValue("@accountEXPIRED", If(strExpired, ""))
            objCmd.Parameters.AddWithValue("@accountORDERID", If(strOrderID, ""))
            intResult = objCmd.ExecuteNonQuery()
            Return intResult
        Catch ex As Exception
            ' Rethrowing hands the error to LicenseGenerate's Catch, which writes it to the
            ' response.
            Throw

        Finally
            objOdbcConn.Close()
            objCmd = Nothing
            strSQLString = Nothing
            intResult = Nothing
            strConnString = Nothing
        End Try
    End Function

End Class
