Option Explicit On
Option Strict On

Imports System.Configuration.ConfigurationManager
Imports System.IO

Public Class DatabaseUpload
    Inherits System.Web.UI.Page

    Dim GarreNex As New StoreLocatorAdminV2.Wellatro.GarreNex

    ''' <summary>
    ''' The setting is appended with no separator, so it must be relative to the application folder
    ''' and end with a path separator.
    ''' </summary>
    Private Shared strImportPath As String = AppDomain.CurrentDomain.BaseDirectory & System.Configuration.ConfigurationManager.AppSettings("strImportPath")
    Private Shared StrConnEvtaDorMySQL As String = System.Configuration.ConfigurationManager.AppSettings("StrConnEvtaDorMySQL")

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
        If Page.IsPostBack = False Then
            ' Cancelling the dialog returns false and stops the postback.
            btnUpload.Attributes.Add("onclick", "return confirm(""Are you sure you want to update database? This action can not be undone!"")")
        End If

    End Sub

    Private Function UploadToServer() As Boolean
        Dim strFilePath As String = txtFileName.PostedFile.FileName
        Dim strFileName As String = Path.GetFileName(strFilePath)

        Try
            ' Naming the file by session ID keeps concurrent sessions from overwriting each
            ' other's uploads; AddFiles rebuilds the same name to find it.
            txtFileName.PostedFile.SaveAs(strImportPath & Session.SessionID & ".csv")
            Return True
        Catch exp As Exception
            Response.Write("UploadToServer-" & exp.Message)
            Return False
        Finally
            strFilePath = Nothing
            strFileName = Nothing
        End Try
    End Function

    Private Sub AddFiles()
        Dim strFullPath As String

        Dim count As Integer = 0
        Dim i As Integer = 0

        Try
            ' Old rows are deleted before importing, so the table holds only this file's rows.
            strFullPath = strImportPath & Session.SessionID & ".csv"

            'Delete previous data
            GarreNex.deleteEvtaDor()

            'Import new data
            count = CInt(GarreNex.importEvtaDor(strFullPath))

            'Delete temporary file
            File.Delete(strImportPath & Session.SessionID & ".csv")

            ' The label was cleared on click, so a status shows only when every step succeeded.
            lblMessage.Text = "<font color=""black"">Status: Upload completed.</font>"

        Catch exp As Exception
            Response.Write("DatabaseUpload-" & exp.Message & vbNewLine & "Row " & i & " incorrect.")
            File.Delete(strImportPath & Session.SessionID & ".csv")
        Finally
            count = 0
            i = 0
            strFullPath = Nothing
        End Try
    End Sub

    Private Sub btnUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpload.Click
        lblMessage.Text = ""
        ' Must run after UploadToServer, which saves the file this step imports; the old rows stay
        ' when the file could not be saved.
        If UploadToServer() Then AddFiles()
    End Sub
End Class
