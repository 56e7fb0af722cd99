Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests' browser: keeps the session cookie, and posts the current page's form back as a browser
''' does, with every field it holds (view state and event validation included).
''' </summary>
Public Class Browser
    ''' <summary>
    ''' The single-company site listens on port 8080 and the hosted site on 8081, both on loopback.
    ''' </summary>
    Public Const SingleSite As String = "http://127.0.0.1:8080/"
    Public Const HostedSite As String = "http://127.0.0.1:8081/"

    ''' <summary>
    ''' Each Browser owns its own HttpClient and cookie container, so separate instances act as
    ''' separate sessions.
    ''' </summary>
    Private ReadOnly client As HttpClient
    ''' <summary>
    ''' Html holds the last response body. Send reads the form from it, so a Post or Upload needs an
    ''' earlier Get or Post on the same instance.
    ''' </summary>
    Public Html As String = ""
    ''' <summary>
    ''' Url tracks the address of the page last shown, so relative page names and form actions
    ''' resolve against it.
    ''' </summary>
    Public Url As Uri

    Public Sub New(Optional ByVal hosted As Boolean = False)
        Url = New Uri(If(hosted, HostedSite, SingleSite))
        client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
    End Sub

    Public Function [Get](ByVal page As String) As String
        ' .Result waits synchronously; the assembly turns off parallel test runs, so only one
        ' request is in flight at a time.
        Return Take(client.GetAsync(New Uri(Url, page)).Result)
    End Function

    ''' <summary>Clicks a submit button (or, with button "", posts with only the given fields changed).</summary>
    Public Function Post(ByVal button As String, ParamArray fields() As String) As String
        ' A plain post carries no file part, so the three file arguments are Nothing.
        Return Send(button, fields, Nothing, Nothing, Nothing)
    End Function

    ''' <summary>Posts the form with a file in the named file field.</summary>
    Public Function Upload(ByVal button As String, ByVal fileField As String, ByVal fileName As String, ByVal content As String, ParamArray fields() As String) As String
        Return Send(button, fields, fileField, fileName, content)
    End Function

    ''' <summary>
    ''' The form is rebuilt as a browser would submit it: named inputs, selects and textareas from
    ''' Html, then the clicked button, then the caller's overrides, each later step replacing a
    ''' value of the same name.
    ''' </summary>
    Private Function Send(ByVal button As String, ByVal fields() As String, ByVal fileField As String, ByVal fileName As String, ByVal content As String) As String
        Dim values As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim tag = m.Value, name = Attr(tag, "name"), kind = Attr(tag, "type").ToLower()
            ' Unnamed inputs, buttons and file inputs are skipped; the clicked button is added
            ' later on its own and files only come through Upload.
            If name = "" OrElse kind = "submit" OrElse kind = "image" OrElse kind = "button" OrElse kind = "file" Then Continue For
            ' Unchecked boxes and radios are not sent. The check is a plain substring test for
            ' "checked" anywhere in the tag.
            If (kind = "checkbox" OrElse kind = "radio") AndAlso Not tag.Contains("checked") Then Continue For
            ' A checked box with no value attribute posts "on", the default a browser sends.
            values(name) = If(kind = "checkbox" AndAlso Attr(tag, "value") = "", "on", Attr(tag, "value"))
        Next
        ' For each select the first option is the default and the last option marked "selected"
        ' wins; a select with no options posts nothing.
        For Each m As Match In Regex.Matches(Html, "<select\b[^>]*>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim options = Regex.Matches(m.Groups(1).Value, "<option\b[^>]*>", RegexOptions.IgnoreCase)
            If options.Count = 0 Then Continue For
            Dim chosen = options(0).Value
            For Each o As Match In options
                If o.Value.Contains("selected") Then chosen = o.Value
            Next
            ' Only the option's value attribute is posted, so an option without one posts "".
            values(Attr(m.Value, "name")) = Attr(chosen, "value")
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea\b[^>]*>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ' HTML drops one line break right after the opening textarea tag, so leading CR and LF
            ' are trimmed before the content is decoded.
            values(Attr(m.Value, "name")) = WebUtility.HtmlDecode(m.Groups(1).Value.TrimStart(ControlChars.Cr, ControlChars.Lf))
        Next
        If button <> "" Then
            ' The button is found by its exact name and posted with its own value, which is how
            ' ASP.NET tells which button was clicked. An unknown name still posts that name with
            ' "".
            Dim tag = Regex.Match(Html, "<input\b[^>]*name=""" & Regex.Escape(button) & """[^>]*>").Value
            values(button) = Attr(tag, "value")
        End If
        ' The fields come as name/value pairs, so an odd count throws. A pair overrides a value
        ' read from the form, or adds a name the form does not have.
        For i = 0 To fields.Length - 1 Step 2
            values(fields(i)) = fields(i + 1)
        Next

        ' Multipart encoding is used for every post so a file part can join the same body; ASP.NET
        ' reads form fields from multipart bodies as well as URL-encoded ones.
        Dim body As New MultipartFormDataContent()
        For Each pair In values
            body.Add(New StringContent(pair.Value), pair.Key)
        Next
        ' The file content is sent as UTF-8 bytes under the given field and file name.
        If fileField IsNot Nothing Then body.Add(New ByteArrayContent(System.Text.Encoding.UTF8.GetBytes(content)), fileField, fileName)
        ' The action comes from the first form on the page and is HTML-decoded so "&amp;" in its
        ' query becomes "&"; an empty action resolves to the current Url.
        Dim action = WebUtility.HtmlDecode(Attr(Regex.Match(Html, "<form\b[^>]*>").Value, "action"))
        Return Take(client.PostAsync(New Uri(Url, action), body).Result)
    End Function

    Private Function Take(ByVal response As HttpResponseMessage) As String
        ' RequestMessage holds the last request HttpClient sent, after any redirects it followed,
        ' so Url names the page whose HTML is returned.
        Url = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        ' This finds the first double-quoted attribute of that name, matched case-insensitively,
        ' and decodes its entities; a missing attribute gives "".
        Return WebUtility.HtmlDecode(Regex.Match(tag, "\b" & name & "=""([^""]*)""", RegexOptions.IgnoreCase).Groups(1).Value)
    End Function

    ''' <summary>The inner text of the element with the given id, tags stripped.</summary>
    Public Function Text(ByVal id As String) As String
        ' The backreference makes the match close on the same tag name that opened it. The match
        ' is non-greedy, so a nested element of the same name ends it early, and an id that is not
        ' found gives "".
        Dim m = Regex.Match(Html, "<(\w+)[^>]*\bid=""" & Regex.Escape(id) & """[^>]*>(.*?)</\1>", RegexOptions.Singleline)
        Return WebUtility.HtmlDecode(Regex.Replace(m.Groups(2).Value, "<[^>]*>", "")).Trim()
    End Function

    ''' <summary>Signs in on default.aspx.</summary>
    Public Function SignIn(ByVal name As String, ByVal password As String) As String
        ' default.aspx is loaded first so Post has a sign-in form to fill; the name always goes
        ' into the txtEmail box.
        [Get]("default.aspx")
        Return Post("btnSubmit", "txtEmail", name, "txtPassword", password)
    End Function
End Class

''' <summary>Direct access to the site's databases, for a test to arrange its own rows and read what a page wrote.</summary>
Public Class Db
    Public Shared Function Connection(Optional ByVal hosted As Boolean = False) As String
        ' The tests' own app settings supply the connection strings: strConnLive for the hosted
        ' database, strConnStoreLocatorMySQL for the single-company one.
        Return System.Configuration.ConfigurationManager.AppSettings(If(hosted, "strConnLive", "strConnStoreLocatorMySQL"))
    End Function

    Public Shared Function Execute(ByVal sql As String, ParamArray values() As Object) As Integer
        ' Execute and Scalar always use the single-company database; hosted tests call Run with
        ' hosted set to True.
        Return Run(False, sql, values, Function(c) c.ExecuteNonQuery())
    End Function

    Public Shared Function Scalar(ByVal sql As String, ParamArray values() As Object) As Object
        Return Run(False, sql, values, Function(c) c.ExecuteScalar())
    End Function

    Public Shared Function Run(Of T)(ByVal hosted As Boolean, ByVal sql As String, ByVal values() As Object, ByVal action As Func(Of Odbc.OdbcCommand, T)) As T
        Using conn As New Odbc.OdbcConnection(Connection(hosted)), cmd As New Odbc.OdbcCommand(sql, conn)
            For Each value In values
                ' ODBC binds parameters by position, so values must follow the order of the "?"
                ' marks in sql, and the parameter name is ignored.
                cmd.Parameters.AddWithValue("?", value)
            Next
            conn.Open()
            ' The action runs while the connection is open, and its result is returned before
            ' Using closes the command and connection.
            Return action(cmd)
        End Using
    End Function
End Class

''' <summary>What the loopback mail server received (start.sh logs every message to .run/mail.log).</summary>
Public Class Mail
    Public Shared Function Log() As String
        Dim path = RunFile("mail.log")
        ' A missing log reads as "", so searches in it simply find nothing.
        Return If(IO.File.Exists(path), IO.File.ReadAllText(path), "")
    End Function

    ''' <summary>The path of a file that start.sh's servers write under .run/.</summary>
    Public Shared Function RunFile(ByVal name As String) As String
        ' The path climbs four directories from the test binaries to .run, so it depends on how
        ' deep the build output sits.
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", ".run", name)
    End Function
End Class
