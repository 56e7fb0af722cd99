Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>The order system's pages, License.aspx and evtadordesktop.aspx, through the single-company site.</summary>
Public Class OrderTests

    Private Shared Function Order(ByVal page As String, ByVal query As String) As String
        ' A fresh Browser per call means no session or cookie is shared between orders. The page's
        ' whole response body is returned.
        Return New Browser().Get(page & "?" & query)
    End Function

    ''' <summary>The last message the loopback mail server took for this address ("" if none).</summary>
    Private Shared Function MailTo(ByVal email As String) As String
        Dim found = ""
        ' The log is split at each message marker, and the loop overwrites found on every match,
        ' so the last matching message wins. Each logged line is wrapped as b'...'.
        For Each message In Mail.Log().Split({"MESSAGE FOLLOWS"}, StringSplitOptions.None)
            If message.Contains("b'To: " & email & "'") Then found = message
        Next
        Return found
    End Function

    ''' <summary>The accounts the account server stand-in took (start.sh has it write .run/accounts.log).</summary>
    Private Shared Function AccountsPosted(ByVal email As String) As String()
        Dim path = Mail.RunFile("accounts.log")
        ' A missing log gives an empty array. Matching the address followed by a tab stops one
        ' address from matching another that merely begins with it.
        Return If(IO.File.Exists(path), IO.File.ReadAllLines(path), {}).Where(Function(l) l.StartsWith(email & vbTab)).ToArray()
    End Function

    <Fact>
    Public Sub LicenseOrderWritesThePasswordAddsTheAccountAndMailsTheKeyFile()
        ' A random eight-character suffix makes the address unique, so mail and account entries
        ' from earlier runs can't match.
        Dim email = "ot-" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@test.example"
        Try
            ' The response body is the new password itself.
            Dim password = Order("License.aspx", "name=Ann%20Lee&email=" & email & "&orderid=OT-1&mode=x571g&compname=Acme")
            Assert.Matches("^[A-Z0-9]{8}$", password)

            ' Read inside Db.Run, the Assert on Read fails the test if no account row was written.
            Dim row = Db.Run(False, "SELECT accountPASS, accountMODE, accountORDERID, accountEXPIRED FROM Accounts WHERE accountNAME = ?", {email},
                             Function(c)
                                 Using r = c.ExecuteReader()
                                     Assert.True(r.Read())
                                     Return {r.GetString(0), r.GetString(1), r.GetString(2), r.GetString(3)}
                                 End Using
                             End Function)
            ' The expected expiry is one year from today, formatted as MM/dd/yyyy.
            Assert.Equal({password, "111", "OT-1", Now.AddYears(1).ToString("MM/dd/yyyy")}, row)

            Dim message = MailTo(email)
            Assert.Contains("b'Dear Ann Lee,'", message)
            Assert.Contains("b'Your password: " & password & "'", message)
            ' The base64 body of License.key follows its filename line and one empty b'' line.
            Dim attachment = Regex.Match(message, "filename=License\.key'\s+b''\s+b'([A-Za-z0-9+/=]+)'").Groups(1).Value
            ' The key file's lines are the address, the company, and then a key in four groups of
            ' four hex digits.
            Dim keyFile = Text.Encoding.UTF8.GetString(Convert.FromBase64String(attachment)).Split(ControlChars.Lf)
            Assert.Equal(email, keyFile(0))
            Assert.Equal("Acme", keyFile(1))
            Assert.Matches("^[0-9A-F]{4}(-[0-9A-F]{4}){3}$", keyFile(2))
        Finally
            ' The account is removed even when an assertion above fails.
            Db.Execute("DELETE FROM Accounts WHERE accountNAME = ?", email)
        End Try
    End Sub

    <Fact>
    Public Sub DesktopOrderMailsTheKeyAndPostsTheModesAccounts()
        Dim email = "ot-" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@test.example"
        Dim key = Order("evtadordesktop.aspx", "name=Bo%20Ng&email=" & email & "&orderid=OT-2&mode=60r5q")
        ' The desktop order answers with a 40-digit hex register key.
        Assert.Matches("^[0-9A-F]{40}$", key)

        Dim message = MailTo(email)
        Assert.Contains("b'Subject: Your order: EvtaDor Desktop'", message)
        Assert.Contains("b'Your register key: " & key & "'", message)
        ' The test expects two account lines, for modes 6 and then 22, each carrying the same name
        ' and order ID.
        Assert.Equal({email & vbTab & "Bo Ng" & vbTab & "6" & vbTab & "OT-2", email & vbTab & "Bo Ng" & vbTab & "22" & vbTab & "OT-2"}, AccountsPosted(email))
    End Sub

    <Fact>
    Public Sub IncompleteOrdersDoNothingAndAFailedMailSaysSo()
        Dim email = "ot-" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@test.example"
        ' Without an orderid, both pages return an empty body. The checks below confirm that no
        ' account, mail or posted account results.
        Assert.Equal("", Order("License.aspx", "name=Ann&email=" & email & "&compname=Acme"))
        Assert.Equal("", Order("evtadordesktop.aspx", "name=Bo&email=" & email & "&mode=43y9k"))
        Assert.Equal(0, CInt(Db.Scalar("SELECT COUNT(*) FROM Accounts WHERE accountNAME = ?", email)))
        Assert.Equal("", MailTo(email))
        Assert.Empty(AccountsPosted(email))

        ' This order carries an orderid, but the address can't be mailed, so the page reports the
        ' failure in its body.
        Assert.StartsWith("Failed to send email.", Order("evtadordesktop.aspx", "name=Bo&email=not-an-address&orderid=OT-4"))
    End Sub
End Class
