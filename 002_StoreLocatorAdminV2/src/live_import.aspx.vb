' An ASP.NET page that takes an uploaded comma-delimited file of stores and inserts each row
' through GarreNex. On the import click, the posted file is saved in the import directory under
' the session ID. ImportStore then reads it back line by line, splits each line with CsvParser,
' maps the columns onto a Store and calls addStore. When Application("Live") is true, a
' per-session store limit is checked with StoreCount before reading and again before each row.
' DeleteStore runs first when overwrite is chosen, and rejected row numbers are gathered into
' lblMessage.
Imports System.Data
Imports StoreLocatorAdminV2.Wellatro
Imports System.Configuration
Imports System.IO


Partial Class live_import
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The config value is joined directly to the session ID and ".txt", so it needs a trailing
    ''' path separator or the file name runs into the directory name.
    ''' </summary>
    Shared strImportPath As String = System.AppDomain.CurrentDomain.BaseDirectory & ConfigurationManager.AppSettings("strImportPath")

    ''' <summary>
    ''' One instance per page request, shared by the add, get and delete calls below.
    ''' </summary>
    Private GarreNex As New Wellatro.GarreNex()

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
    ''' Runs only on the first load. Confirm's result is returned from onclick, so choosing Cancel
    ''' stops the postback and the import never starts.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then
            ' Put user code to initialize the page here
            If Wellatro.GarreNex.StoreCategories Then
                Me.litFormat.Text = "* The format of comma-delimited text file is Categories, ZIPCode, Name, Address1, Address2, City, State, Country, Tel No, Fax No, Email, Web Site, Custom1, Custom 2, Custom3, Custom 4, Custom 5, Hidden and Preferred. Please insert ""0"" or ""1"" for hidden and preferred column (""1""= ""YES"", ""0""=""NO"")."
            End If
            Me.btnImport.Attributes.Add("onclick", "return confirm(""Are you sure you want to import stores?"")")
        End If
    End Sub


    ''' <summary>
    ''' The message is cleared first so text from an earlier attempt is not shown, and the import
    ''' runs only if the upload succeeded.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Me.lblMessage.Text = ""
        If UploadToServer() = False Then
            Exit Sub
        End If
        Call ImportStore()
    End Sub

    ''' <summary>
    ''' Saves the file as &lt;SessionID&gt;.txt, so each session has one file and a second upload in
    ''' the same session replaces it. It returns False without saving when the directory is missing,
    ''' and exceptions are written straight to the response.
    ''' </summary>
    Private Function UploadToServer() As Boolean
        Dim strFullPath As String = txtFileName.PostedFile.FileName
        Dim strFile As String = Path.GetFileName(strFullPath)
        Try
            If Directory.Exists(strImportPath) = False Then
                Me.lblMessage.Text = "Import directory not found."
                Return False
            End If
            txtFileName.PostedFile.SaveAs(strImportPath + Session.SessionID + ".txt")
            Return True
        Catch ex As Exception
            Response.Write("UploadToServer-" + ex.Message)
            Return False
        Finally
            strFullPath = Nothing
            strFile = Nothing
        End Try

    End Function

    Private Sub ImportStore()
        Dim store As New Wellatro.Lookup.Store
        Dim aryList As New ArrayList
        Dim storecount As Integer
        ' Default limit, replaced by Session("StoreLimit") when that is set.
        Dim storelimit As Integer = 100
        Dim strFullPath As String
        Dim sr As StreamReader
        Dim strRead As String
        Dim intNo As Integer
        Dim strRowList As String
        Dim intResult As Integer

        Try
            If rdoOverwrite.Checked = True Then
                ' The delete happens before any limit check, so overwriting clears the user's
                ' stores before they are counted.
                Call DeleteStore()
            End If

            If Application("Live") = True Then
                If Session("StoreLimit") IsNot Nothing Then
                    storelimit = Session("StoreLimit")
                End If

                ' StoreCount reports 0 below 100 stores. For example, with 150 stores and the
                ' default limit of 100, 150 >= 100 and the import stops here.
                storecount = Me.StoreCount()
                If storecount >= storelimit Then
                    Me.lblMessage.Text = "You have reach maximum " & storelimit & " stores."
                    Exit Sub
                End If
            End If

            strFullPath = strImportPath + Session.SessionID + ".txt"
            sr = File.OpenText(strFullPath)
            Do
                strRead = sr.ReadLine
                ' ReadLine returns Nothing at end of file. A blank line is counted and skipped.
                If strRead Is Nothing Then
                    Exit Do
                ElseIf strRead = "" Then
                    intNo = intNo + 1
                    GoTo NextRow
                End If
                If Application("Live") = True Then
                    If Session("StoreLimit") IsNot Nothing Then
                        storelimit = Session("StoreLimit")
                    End If

                    ' Re-queried before every non-blank row, since each insert adds a store. Exit
                    ' Sub here keeps the rows already inserted and replaces the row report with
                    ' the limit message.
                    storecount = Me.StoreCount()
                    If storecount >= storelimit Then
                        Me.lblMessage.Text = "You have reach maximum " & storelimit & " stores."
                        Exit Sub
                    End If
                End If
                ' Counts every line, blank or rejected, so the reported row numbers are 1-based
                ' line numbers of the file.
                intNo = intNo + 1
                aryList = CsvParser.CSVParser(strRead)

                ' Fields are indexed from the end so one set of offsets serves both layouts. With
                ' 19 columns, Count-18 is index 1 (after Categories); with 18, it is index 0.
                If aryList.Count = 18 Or (Wellatro.GarreNex.StoreCategories And aryList.Count = 19) Then
                    If Wellatro.GarreNex.StoreCategories Then
                        ' When categories are enabled, an 18-column row is rejected rather than
                        ' stored without a category.
                        If aryList.Count = 19 Then
                            store.Categories = aryList(aryList.Count - 19)
                        Else
                            strRowList = strRowList + intNo.ToString + ","
                            GoTo NextRow
                        End If
                    End If
                    store.ZipCode = aryList(aryList.Count - 18)
                    store.Name = aryList(aryList.Count - 17)
                    store.Address1 = aryList(aryList.Count - 16)
                    store.Address2 = aryList(aryList.Count - 15)
                    store.City = aryList(aryList.Count - 14)
                    store.State = aryList(aryList.Count - 13)
                    store.Country = aryList(aryList.Count - 12)
                    store.TelNo = aryList(aryList.Count - 11)
                    store.FaxNo = aryList(aryList.Count - 10)
                    store.Email = aryList(aryList.Count - 9)
                    store.Website = aryList(aryList.Count - 8)
                    store.Custom1 = aryList(aryList.Count - 7)
                    store.Custom2 = aryList(aryList.Count - 6)
                    store.Custom3 = aryList(aryList.Count - 5)
                    store.Custom4 = aryList(aryList.Count - 4)
                    store.Custom5 = aryList(aryList.Count - 3)

                    ' Hidden and Preferred must be exactly "0" or "1". A value such as "yes"
                    ' rejects the row before any insert.
                    If aryList(aryList.Count - 2) = "0" Or aryList(aryList.Count - 2) = "1" Then
                        store.Hidden = aryList(aryList.Count - 2)
                    Else
                        strRowList = strRowList + intNo.ToString + ","
                        GoTo NextRow
                    End If
                    If aryList(aryList.Count - 1) = "0" Or aryList(aryList.Count - 1) = "1" Then
                        store.Preferred = aryList(aryList.Count - 1)
                    Else
                        strRowList = strRowList + intNo.ToString + ","
                        GoTo NextRow
                    End If
                    ' In live mode the owner comes from the session; otherwise it is fixed at 1,
                    ' as in DeleteStore.
                    If Application("Live") = True Then
                        store.UserID = Session("WebUserID")
                    Else
                        store.UserID = 1
                    End If
                    intResult = GarreNex.addStore(store)
                    ' A result of 0 from addStore is treated as a failed insert.
                    If intResult = 0 Then
                        strRowList = strRowList + intNo.ToString + ","
                        GoTo NextRow
                    End If
                    ' In live mode this is overwritten by the next StoreCount call.
                    storecount = storecount + 1
                Else
                    ' Wrong column count.
                    strRowList = strRowList + intNo.ToString + ","
                End If
NextRow:
            Loop

            ' strRowList stays Nothing when no row failed, and VB compares Nothing equal to "".
            If strRowList = "" Then
                Me.lblMessage.Text = "<font color=""black"">Status: Upload completed.</font>"
            Else
                ' Drops the trailing comma, so "3,7," is shown as "Row 3,7 Failed to insert."
                Me.lblMessage.Text = "Status: Row " + strRowList.Substring(0, strRowList.Length - 1) + " Failed to insert."
            End If
            If sr IsNot Nothing Then
                sr.Close()
            End If
            ' The reader is closed first so the file can be deleted. The Finally block closes it
            ' again, which StreamReader allows.
            File.Delete(strImportPath + Session.SessionID + ".txt")
        Catch ex As Exception
            ' intNo still holds the line being processed when the exception was raised.
            Me.lblMessage.Text = "ImportStore-" + ex.Message + vbNewLine + "Row " + intNo.ToString + " incorrect."
        Finally
            If sr IsNot Nothing Then
                sr.Close()
            End If

            store = Nothing
            intResult = 0
            intNo = 0
            strRead = Nothing
            aryList = Nothing
            strRowList = Nothing
            strFullPath = Nothing
            sr = Nothing
            storelimit = 0
        End Try
    End Sub

    ''' <summary>
    ''' Fetches all of the session user's stores and returns the row count only when it is at least
    ''' 100, otherwise 0. Errors are written to the response and also yield 0.
    ''' </summary>
    Private Function StoreCount() As Integer
        Dim ds As New DataSet
        Dim store As New Wellatro.Lookup.Store
        Try
            store.UserID = Session("WebUserID")
            ds = GarreNex.getStore(store)
            If ds.Tables(0).Rows.Count >= 100 Then
                Return ds.Tables(0).Rows.Count
            Else
                Return 0
            End If
        Catch ex As Exception
            Response.Write("StoreCount-" + ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Removes all stores for the user. The result is not checked and errors are only written to
    ''' the response, so the import goes on after a failed delete.
    ''' </summary>
    Private Sub DeleteStore()
        Dim store As New Wellatro.Lookup.Store
        Dim result As Integer
        Try
            If Application("Live") = True Then
                store.UserID = Session("WebUserID")
            Else
                store.UserID = 1
            End If

            result = GarreNex.deleteStoreByUser(store)

        Catch ex As Exception
            Response.Write("DeleteStore-" + ex.Message)
        Finally
            result = 0
            store = Nothing
        End Try

    End Sub

End Class
