' Stands in for the vendor's account server (the address evtadordesktop.aspx's CreateAccount posts to,
' web.config strAWASURL). It takes each posted account (EMAIL, NAME, ACCOUNTMODE, ORDERID) and appends it
' as one tab-separated line to the file named on its command line. CreateAccount reads nothing of the answer, so any 200 does.
Module AccountServer
    Sub Main(ByVal args() As String)
        Dim listener As New System.Net.HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:8090/")
        listener.Start()
        Do
            Dim context = listener.GetContext()
            Dim body = New System.IO.StreamReader(context.Request.InputStream).ReadToEnd()
            Dim account = System.Web.HttpUtility.ParseQueryString(body)
            System.IO.File.AppendAllText(args(0), String.Join(vbTab, account("EMAIL"), account("NAME"), account("ACCOUNTMODE"), account("ORDERID")) & vbLf)
            Dim answer = System.Text.Encoding.UTF8.GetBytes("OK")
            context.Response.OutputStream.Write(answer, 0, answer.Length)
            context.Response.Close()
        Loop
    End Sub
End Module
