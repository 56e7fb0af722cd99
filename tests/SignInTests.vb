Imports Xunit

''' <summary>Sign-in, dashboard, sign-out and the library's example page, through the single-company site.</summary>
Public Class SignInTests

    <Fact>
    Public Sub AdminSignsInSeesTheDashboardAndSignsOut()
        ' Clears si- rows left by an earlier run before inserting.
        Db.Execute("DELETE FROM STORE_TABLE WHERE NAME LIKE 'si-%'")
        ' One hidden, preferred store makes sure the hidden and preferred counts aren't zero.
        Db.Execute("INSERT INTO STORE_TABLE (NAME, ZIPCODE, HIDDEN, PREFERRED, USERID) VALUES ('si-a', '00601', 1, 1, 1)")
        Try
            Dim b = StoreTests.SignedIn()
            Assert.EndsWith("/storelocatoradmin.aspx", b.Url.AbsolutePath)
            Assert.Equal("admin", b.Text("lblUserName"))
            ' The counts come from the database when the test runs, so stores added by other tests
            ' for user 1 don't break the checks. The argument is appended to the WHERE clause.
            Dim count = Function(sql As String) Db.Scalar("SELECT COUNT(*) FROM STORE_TABLE WHERE USERID = 1" & sql).ToString()
            Assert.Equal(count(""), b.Text("lblTotalStore"))
            Assert.Equal(count(" AND HIDDEN = 0"), b.Text("lblVisibleStore"))
            Assert.Equal(count(" AND HIDDEN = 1"), b.Text("lblHiddenStore"))
            Assert.Equal(count(" AND PREFERRED = 1"), b.Text("lblPreferredStore"))

            ' After logout, the admin page shows no user name, which is how the sign-out is
            ' confirmed.
            b.Get("logout.aspx")
            b.Get("storelocatoradmin.aspx")
            Assert.Equal("", b.Text("lblUserName"))
        Finally
            Db.Execute("DELETE FROM STORE_TABLE WHERE NAME LIKE 'si-%'")
        End Try
    End Sub

    <Fact>
    Public Sub BadSignInsShowTheirMessages()
        Dim b As New Browser()
        b.SignIn("admin", "wrong")
        Assert.Equal("Status: Invalid user name or password.", b.Text("lblMessage"))
        ' After a failed sign-in, the same form is posted again, one empty field at a time.
        b.Post("btnSubmit", "txtEmail", "", "txtPassword", "x")
        Assert.Equal("Status: User Name cannot be empty.", b.Text("lblMessage"))
        b.Post("btnSubmit", "txtEmail", "admin", "txtPassword", "")
        Assert.Equal("Status: Password cannot be empty.", b.Text("lblMessage"))

        Db.Execute("DELETE FROM USER_TABLE WHERE USERNAME = 'si-inactive'")
        ' This user has the correct password but ISACTIVE = 0, and gets the same message as a
        ' wrong password.
        Db.Execute("INSERT INTO USER_TABLE (USERNAME, USERPASSWORD, ISACTIVE) VALUES ('si-inactive', 'pw', 0)")
        b.SignIn("si-inactive", "pw")
        ' The row is deleted before the assert, so a failing assert doesn't leave it behind.
        Db.Execute("DELETE FROM USER_TABLE WHERE USERNAME = 'si-inactive'")
        Assert.Equal("Status: Invalid user name or password.", b.Text("lblMessage"))
    End Sub

    <Fact>
    Public Sub ExamplePageWritesTheStoresNear00601()
        Db.Execute("DELETE FROM STORE_TABLE WHERE NAME LIKE 'si-%'")
        Db.Execute("INSERT INTO STORE_TABLE (NAME, ZIPCODE, HIDDEN, PREFERRED, USERID) VALUES ('si-example', '00603', 0, 0, 1)")
        Try
            ' The example page needs no sign-in and writes the stores as NAME and DISTANCE
            ' elements.
            Dim html = New Browser().Get("WebForm1.aspx")
            Assert.Contains("<NAME>si-example</NAME>", html)
            Assert.Contains("<DISTANCE>", html)
        Finally
            Db.Execute("DELETE FROM STORE_TABLE WHERE NAME LIKE 'si-%'")
        End Try
    End Sub
End Class
