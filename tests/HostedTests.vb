Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Hosted mode (port 8081, database storelocator_live): sign-up, activation, sign-in by email, profile,
''' password, each company's own stores, the visitor locator and the store limit.</summary>
Public Class HostedTests

    ''' <summary>
    ''' Sql and Count run on the hosted database. Count returns the first column of the first row as
    ''' an Integer, so it also reads ids and flags.
    ''' </summary>
    Private Shared Function Sql(ByVal text As String, ParamArray values() As Object) As Integer
        Return Db.Run(True, text, values, Function(c) c.ExecuteNonQuery())
    End Function

    Private Shared Function Count(ByVal text As String, ParamArray values() As Object) As Integer
        Return CInt(Db.Run(True, text, values, Function(c) c.ExecuteScalar()))
    End Function

    Private Shared Sub CleanUp()
        ' Hosted stores are spread over STORE_TABLE_1 to STORE_TABLE_10, so the cleanup clears
        ' "ht-" stores from all ten.
        For i = 1 To 10
            Sql("DELETE FROM STORE_TABLE_" & i & " WHERE NAME LIKE 'ht-%'")
        Next
        ' Companies and their settings rows are found by the "ht-" email prefix that Unique gives.
        Sql("DELETE FROM CONFIGURATION_TABLE WHERE EMAIL LIKE 'ht-%'")
        Sql("DELETE FROM WEB_USER_TABLE WHERE WEBUSEREMAIL LIKE 'ht-%'")
    End Sub

    ''' <summary>Fills in the sign-up form on a fresh registration page.</summary>
    Private Shared Sub SignUp(ByVal b As Browser, ByVal email As String, ByVal password As String, ByVal again As String, ByVal name As String)
        b.Get("registration.aspx")
        ' A fresh registration page is loaded each time, and the company name is the person's name
        ' plus " Co".
        b.Post("btnSubmit", "txtEmail", email, "txtPassword", password, "txtConfirmPassword", again, "txtName", name, "txtCompanyName", name & " Co")
    End Sub

    ''' <summary>A company signed up through the site and made active; returns its id.</summary>
    Private Shared Function NewCompany(ByVal email As String) As Integer
        SignUp(New Browser(hosted:=True), email, "pw", "pw", email)
        ' The company is activated directly in the database instead of through the mailed link.
        Sql("UPDATE WEB_USER_TABLE SET ISACTIVE = 1 WHERE WEBUSEREMAIL = ?", email)
        ' Count reads the new company's WEBUSERID here, not a count.
        Return Count("SELECT WEBUSERID FROM WEB_USER_TABLE WHERE WEBUSEREMAIL = ?", email)
    End Function

    Private Shared Function Unique() As String
        ' Eight random hex characters keep each email new, so a sign-up never hits the
        ' already-registered check by accident.
        Return "ht-" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@example.com"
    End Function

    <Fact>
    Public Sub CompanySignsUpActivatesByMailSignsInAndKeepsItsProfile()
        CleanUp()
        Try
            Dim email = Unique(), b As New Browser(hosted:=True)
            SignUp(b, email, "pw1", "pw1", "ht-Name")
            ' Sign-up ends on success.aspx with the account inactive and one settings row created
            ' for it.
            Assert.EndsWith("/success.aspx", b.Url.AbsolutePath)
            Assert.Equal(0, Count("SELECT ISACTIVE FROM WEB_USER_TABLE WHERE WEBUSEREMAIL = ?", email))
            Assert.Equal(1, Count("SELECT COUNT(*) FROM CONFIGURATION_TABLE WHERE EMAIL = ?", email))

            b.SignIn(email, "pw1")
            ' An account that is not yet active is sent to activate.aspx instead of the admin
            ' page.
            Assert.EndsWith("/activate.aspx", b.Url.AbsolutePath)
            ' The activation link is taken from the mail log; its key runs up to the first blank
            ' or single quote.
            Dim link = Regex.Match(Mail.Log(), "activate\.aspx\?email=" & Regex.Escape(email) & "&key=[^\s']+").Value
            ' The mailed password must appear only as asterisks; the optional "b" and quotes let
            ' the pattern match however the log quotes each line.
            Assert.Matches(Regex.Escape(email) & "'?\s+b?'?Your password: \*+'", Mail.Log())
            b.Get(link)
            Assert.StartsWith("Status: Congratulations! This account has been activated.", b.Text("lblMessage"))

            ' STORE_TABLE_9 and STORE_TABLE_10 brought to equal counts: the statistics still count every store.
            Dim n9 = Count("SELECT COUNT(*) FROM STORE_TABLE_9"), n10 = Count("SELECT COUNT(*) FROM STORE_TABLE_10")
            ' seq_1_to_N is a MariaDB sequence table that yields N rows. Each table is filled up
            ' to one more than the larger count, for example 5 and 8 become 9 and 9, and at least
            ' one row is always added.
            Sql("INSERT INTO STORE_TABLE_9 (NAME, USERID) SELECT 'ht-stat', 0 FROM seq_1_to_" & (Math.Max(n9, n10) + 1 - n9))
            Sql("INSERT INTO STORE_TABLE_10 (NAME, USERID) SELECT 'ht-stat', 0 FROM seq_1_to_" & (Math.Max(n9, n10) + 1 - n10))
            b.Get("default.aspx")
            ' Both expected counts are read from the database at the moment of the check.
            Assert.Equal("The EvtaDor Store Locator Live is currently supporting " & Count("SELECT COUNT(*) FROM WEB_USER_TABLE") &
                         " companies and " & Count("SELECT COUNT(*) FROM STORE_TABLE") & " unique stores.", b.Text("lblTotalUserStore"))

            ' After activation the same credentials reach the admin page, which shows the person's
            ' name.
            b.Post("btnSubmit", "txtEmail", email, "txtPassword", "pw1")
            Assert.EndsWith("/storelocatoradmin.aspx", b.Url.AbsolutePath)
            Assert.Equal("ht-Name", b.Text("lblUserName"))

            b.Get("usercontrol.aspx")
            Assert.Equal(email, b.Text("lblEmail"))
            Assert.Equal("ht-Name Co", b.Text("lblCompany"))
            b.Post("btnEdit")
            Assert.EndsWith("/userupdate.aspx", b.Url.AbsolutePath)
            ' An empty name is refused and the browser stays on the edit page.
            b.Post("btnSave", "txtName", "")
            Assert.Equal("Status: Please fill in all the required field.", b.Text("lblMessage"))
            b.Post("btnSave", "txtName", "ht-Renamed", "txtCity", "Ponce")
            Assert.EndsWith("/usercontrol.aspx", b.Url.AbsolutePath)
            Assert.Equal("ht-Renamed", b.Text("lblName"))
            Assert.Equal("Ponce", b.Text("lblCity"))
            ' Saving with nothing changed still counts the row as updated (the connection's Option=2).
            b.Post("btnEdit")
            b.Post("btnSave")
            Assert.EndsWith("/usercontrol.aspx", b.Url.AbsolutePath)

            b.Get("changepassword.aspx")
            ' The hosted change-password page takes no id and changes the signed-in company's
            ' password.
            b.Post("btnSubmit", "txtPassword", "pw2", "txtPasswordAgain", "pw2")
            Assert.Equal("Status: Password changed.", b.Text("lblMessage"))
            b.SignIn(email, "pw1")
            Assert.Equal("Status: Invalid user name or password.", b.Text("lblMessage"))
            b.SignIn(email, "pw2")
            Assert.EndsWith("/storelocatoradmin.aspx", b.Url.AbsolutePath)
        Finally
            CleanUp()
        End Try
    End Sub

    <Fact>
    Public Sub SignUpAndActivationErrorsShowTheirMessages()
        CleanUp()
        Try
            Dim email = Unique(), b As New Browser(hosted:=True)
            NewCompany(email)
            SignUp(b, email, "pw", "pw", "ht-Again")
            Assert.Equal("Status: This email address has been registered earlier. Please use another email address.", b.Text("lblMessage"))
            b.Post("btnSubmit", "txtEmail", Unique(), "txtName", "")
            Assert.Equal("Status: Please fill in all the required fields.", b.Text("lblMessage"))
            b.Post("btnSubmit", "txtEmail", Unique(), "txtPassword", "a", "txtConfirmPassword", "b", "txtName", "ht-x")
            Assert.Equal("Status: You have entered two different passwords. Please confirm the password again.", b.Text("lblMessage"))
            ' Only the company made by NewCompany exists; none of the failed sign-ups added a row.
            Assert.Equal(1, Count("SELECT COUNT(*) FROM WEB_USER_TABLE WHERE WEBUSEREMAIL LIKE 'ht-%'"))

            ' The account is made inactive again so a wrong key is tried on an account that still
            ' needs activation, and it must stay inactive.
            Sql("UPDATE WEB_USER_TABLE SET ISACTIVE = 0 WHERE WEBUSEREMAIL = ?", email)
            b.Get("activate.aspx")
            b.Post("btnSubmit", "txtEmail", email, "txtActivationKey", "d3JvbmcgYWN0aXZhdGlvbiBrZXk=")
            Assert.Equal("Status: Invalid Activation Key.", b.Text("lblMessage"))
            Assert.Equal(0, Count("SELECT ISACTIVE FROM WEB_USER_TABLE WHERE WEBUSEREMAIL = ?", email))
        Finally
            CleanUp()
        End Try
    End Sub

    <Fact>
    Public Sub EachCompanyKeepsItsOwnStoresAndItsVisitorsFindThem()
        CleanUp()
        Try
            Dim emails = {Unique(), Unique()}
            ' Two companies are created and activated so each can be checked against the other's
            ' store.
            Dim ids = emails.Select(Function(e) NewCompany(e)).ToArray()
            For i = 0 To 1
                Dim b As New Browser(hosted:=True)
                b.SignIn(emails(i), "pw")
                b.Get("storeupdate.aspx")
                ' Each company adds one store at 00601; its own list and store count show only
                ' that store.
                b.Post("btnSubmit", "txtZipCode", "00601", "txtName", "ht-store-" & i)
                Assert.EndsWith("/storemaintenance.aspx", b.Url.AbsolutePath)
                Assert.Contains("ht-store-" & i, b.Html)
                Assert.DoesNotContain("ht-store-" & (1 - i), b.Html)
                b.Get("storelocatoradmin.aspx")
                Assert.Equal("1", b.Text("lblTotalStore"))
            Next
            For i = 0 To 1
                ' A visitor's locator with the company's uid lists only that company's store.
                Dim visitor = New Browser(hosted:=True).Get("locator.aspx?uid=" & ids(i) & "&zip=00601")
                Assert.Contains("ht-store-" & i, visitor)
                Assert.DoesNotContain("ht-store-" & (1 - i), visitor)
            Next
        Finally
            CleanUp()
        End Try
    End Sub

    <Fact>
    Public Sub StoreLimitStopsAnImportAndAnAdd()
        CleanUp()
        Try
            Dim email = Unique(), id = NewCompany(email)
            ' The table follows from the id's last digit, with 0 mapping to 10: id 23 uses
            ' STORE_TABLE_3 and id 30 uses STORE_TABLE_10.
            Dim table = "STORE_TABLE_" & If(id Mod 10 = 0, 10, id Mod 10)
            ' 99 stores are preloaded, one short of the 100-store limit.
            Sql("INSERT INTO " & table & " (NAME, ZIPCODE, USERID) SELECT CONCAT('ht-', seq), '00601', ? FROM seq_1_to_99", id)
            Dim b As New Browser(hosted:=True)
            b.SignIn(email, "pw")

            b.Get("live_import.aspx")
            ' One comma-separated import line with only the category, ZIP code and name filled in.
            Dim row = Function(name As String) "outlet,00601," & name & ",,,,,US,,,,,,,,,,0,0" & vbLf
            b.Upload("btnImport", "txtFileName", "stores.txt", row("ht-imp1") & row("ht-imp2"))
            ' With one slot left the first imported row is added and the second is stopped, which
            ' leaves exactly 100 rows.
            Assert.Equal("You have reach maximum 100 stores.", b.Text("lblMessage"))
            Assert.Equal(100, Count("SELECT COUNT(*) FROM " & table & " WHERE USERID = ?", id))

            b.Get("storeupdate.aspx")
            ' At 100 stores a single manual add is refused and the count stays at 100.
            b.Post("btnSubmit", "txtZipCode", "00601", "txtName", "ht-one-more")
            Assert.Equal("You have reach maximum 100 stores.", b.Text("lblMessage"))
            Assert.Equal(100, Count("SELECT COUNT(*) FROM " & table & " WHERE USERID = ?", id))
        Finally
            CleanUp()
        End Try
    End Sub
End Class
