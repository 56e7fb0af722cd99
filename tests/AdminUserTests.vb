Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>The admin users (USER_TABLE) and their passwords through the single-company site.</summary>
Public Class AdminUserTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so calling Dispose here clears any 'au-' rows an
    ''' aborted earlier run left behind before the test adds its own.
    ''' </summary>
    Public Sub New()
        Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The LIKE pattern limits the delete to users whose names start with "au-", so the
        ' built-in admin row and other tests' users are kept.
        Db.Execute("DELETE FROM USER_TABLE WHERE USERNAME LIKE 'au-%'")
    End Sub

    ''' <summary>
    ''' A fresh Browser has its own cookie container, so each check starts with no session. Success
    ''' means the sign-in post ended on storelocatoradmin.aspx; any other page counts as a refused
    ''' sign-in.
    ''' </summary>
    Private Shared Function SignsIn(ByVal name As String, ByVal password As String) As Boolean
        Dim b As New Browser()
        b.SignIn(name, password)
        Return b.Url.AbsolutePath.EndsWith("/storelocatoradmin.aspx")
    End Function

    <Fact>
    Public Sub AddedUserSignsInUntilDisabledChangesPasswordAndIsDeleted()
        Dim b = StoreTests.SignedIn()
        b.Get("LiveUserMaintenance.aspx")
        ' The admin row must offer neither a delete nor an active-toggle button, so the lookup for
        ' both is expected to give an empty string.
        Assert.Equal("", StoreTests.RowButton(b, "admin", "btnIDelete"))
        Assert.Equal("", StoreTests.RowButton(b, "admin", "btnIIsActive"))
        ' ddlIsActive "1" adds the user as active, which the list shows as "Yes" in the cell after
        ' the name.
        b.Post("btnAdd", "txtUserName", "au-new", "txtPassword", "pw1", "ddlIsActive", "1")
        Assert.Equal("Status: Add user completed.", b.Text("lblMessage"))
        Assert.Contains(">au-new</td><td>Yes<", b.Html)
        Assert.True(SignsIn("au-new", "pw1"))

        ' The toggle flips Yes to No and back; while the user is inactive the same password is
        ' refused, and a second toggle restores sign-in.
        b.Post(StoreTests.RowButton(b, "au-new", "btnIIsActive"))
        Assert.Equal("Status: Is Active update completed.", b.Text("lblMessage"))
        Assert.Contains(">au-new</td><td>No<", b.Html)
        Assert.False(SignsIn("au-new", "pw1"))
        b.Post(StoreTests.RowButton(b, "au-new", "btnIIsActive"))
        Assert.True(SignsIn("au-new", "pw1"))

        ' The USERID is read from the table so the test follows the exact changepassword.aspx link
        ' the list renders for this row, not a URL it built itself.
        Dim id = Db.Scalar("SELECT USERID FROM USER_TABLE WHERE USERNAME = 'au-new'").ToString()
        b.Get(Regex.Match(b.Html, "href=""(changepassword\.aspx\?id=" & id & ")""").Groups(1).Value)
        b.Post("btnSubmit", "txtPassword", "pw2", "txtPasswordAgain", "pw2")
        Assert.Equal("Status: Password changed.", b.Text("lblMessage"))
        Assert.True(SignsIn("au-new", "pw2"))
        Assert.False(SignsIn("au-new", "pw1"))

        ' The list is reloaded because the last post left the browser on changepassword.aspx,
        ' whose form has no row buttons.
        b.Get("LiveUserMaintenance.aspx")
        b.Post(StoreTests.RowButton(b, "au-new", "btnIDelete"))
        Assert.Equal("Status: Delete completed.", b.Text("lblMessage"))
        Assert.DoesNotContain(">au-new<", b.Html)
        Assert.False(SignsIn("au-new", "pw2"))
    End Sub

    <Fact>
    Public Sub UserListPagesByAdminMaxRecord()
        ' The page size is set to the user count minus one, so exactly one row spills onto page 2.
        ' With three users, for example, the page holds two and the test expects the newest row,
        ' 'au-last', to be the one pushed over.
        Db.Execute("INSERT INTO USER_TABLE (USERNAME, USERPASSWORD, ISACTIVE) VALUES ('au-last', 'pw', 1)")
        ' The original page size is kept so the Finally block can restore it even when an
        ' assertion fails.
        Dim pageSize = Db.Scalar("SELECT ADMINMAXRECORD FROM CONFIGURATION_TABLE WHERE USERID = 1")
        Db.Execute("UPDATE CONFIGURATION_TABLE SET ADMINMAXRECORD = (SELECT COUNT(*) - 1 FROM USER_TABLE) WHERE USERID = 1")
        Try
            Dim b = StoreTests.SignedIn()
            b.Get("LiveUserMaintenance.aspx")
            Assert.DoesNotContain(">au-last<", b.Html)
            ' Paging is a postback with no button and __EVENTTARGET set to the pager link for page
            ' "2", the way a link-button postback reaches the server.
            b.Post("", "__EVENTTARGET", StoreTests.PageLink(b, "2"))
            Assert.Contains(">au-last<", b.Html)
        Finally
            Db.Execute("UPDATE CONFIGURATION_TABLE SET ADMINMAXRECORD = ? WHERE USERID = 1", pageSize)
        End Try
    End Sub

    <Fact>
    Public Sub EmptyOrMismatchedEntriesShowTheirMessages()
        Dim b = StoreTests.SignedIn()
        b.Get("LiveUserMaintenance.aspx")
        b.Post("btnAdd", "txtUserName", " ", "txtPassword", "pw")
        Assert.Equal("User name cannot be empty.", b.Text("lblMessage"))
        ' On a rejected entry the page is expected to render the configured ODDCOLOR as a
        ' background colour; the match ignores case because the colour's letters may be cased
        ' differently in the HTML and the database.
        Assert.Contains("background-color:" & Db.Scalar("SELECT ODDCOLOR FROM CONFIGURATION_TABLE WHERE USERID = 1").ToString(), b.Html, StringComparison.OrdinalIgnoreCase)
        ' A password of one blank is rejected as well, and the count check that follows confirms
        ' neither failed add left a row.
        b.Post("btnAdd", "txtUserName", "au-x", "txtPassword", " ")
        Assert.Equal("Password cannot be empty.", b.Text("lblMessage"))
        Assert.Equal(0, CInt(Db.Scalar("SELECT COUNT(*) FROM USER_TABLE WHERE USERNAME = 'au-x'")))

        ' The user is inserted directly so changepassword.aspx gets a known id and a known stored
        ' password, 'pw', to compare against after each failed change.
        Db.Execute("INSERT INTO USER_TABLE (USERNAME, USERPASSWORD, ISACTIVE) VALUES ('au-x', 'pw', 1)")
        b.Get("changepassword.aspx?id=" & Db.Scalar("SELECT USERID FROM USER_TABLE WHERE USERNAME = 'au-x'").ToString())
        ' Each of the three posts fails in its own way (empty first box, empty second box, boxes
        ' that differ), and none of them may alter the stored password.
        b.Post("btnSubmit", "txtPassword", "", "txtPasswordAgain", "new")
        Assert.Equal("Status: Password cannot be empty.", b.Text("lblMessage"))
        b.Post("btnSubmit", "txtPassword", "new", "txtPasswordAgain", "")
        Assert.Equal("Status: Please fill in your password again.", b.Text("lblMessage"))
        b.Post("btnSubmit", "txtPassword", "new", "txtPasswordAgain", "other")
        Assert.Equal("Status: Please re-enter your new password.", b.Text("lblMessage"))
        Assert.Equal("pw", Db.Scalar("SELECT USERPASSWORD FROM USER_TABLE WHERE USERNAME = 'au-x'"))

        ' A visitor who has not signed in changes no one's password.
        Dim visitor As New Browser()
        ' The visitor opens the same page and query but carries no session cookie; the leading
        ' slash is trimmed so the path resolves relative to the site root.
        visitor.Get(b.Url.PathAndQuery.TrimStart("/"c))
        visitor.Post("btnSubmit", "txtPassword", "new", "txtPasswordAgain", "new")
        Assert.Equal("Status: Failed to change password. Please try again.", visitor.Text("lblMessage"))
        Assert.Equal("pw", Db.Scalar("SELECT USERPASSWORD FROM USER_TABLE WHERE USERNAME = 'au-x'"))
    End Sub
End Class
