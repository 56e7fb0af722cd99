' Builds a copy-and-paste HTML search form from the configuration row cached in
' Session("Configuration"), then shows it in txtURL as markup and in lblURL as a rendered preview.
' Page_Load calls BindURL on every request, postbacks included. Labels and the two ranges start
' from built-in defaults and are replaced by the CUSTOM* columns only when Session("OldDatabase")
' is False. The distance and record rows are each emitted only when their default number is
' non-negative and their range string is non-empty. If the session holds no configuration, or its
' first table has no rows, neither control is set.
Imports StoreLocatorAdminV2.Wellatro
Imports System.Data
Imports System.Data.SqlClient

Public Class samplecode
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents Header1 As live_Header
    Protected WithEvents Menu1 As live_Menu
    Protected WithEvents txtURL As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblURL As System.Web.UI.WebControls.Label
    Protected WithEvents Footer1 As live_Footer

    ''' <summary>
    ''' Supplies the DBNull helper that reads every configuration column below.
    ''' </summary>
    Private GarreNex As New GarreNex

#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Because this also runs on postback, any edit made in txtURL is overwritten from the
        ' session each time configuration is present.
        BindURL()
    End Sub

    Private Sub BindURL()
        ' Comma-separated list that becomes one OPTION per piece; this default yields six options,
        ' 5 through 250.
        Dim DefaultDistance As String = "5,10,25,50,100,250"
        Dim DefaultDistanceTemp As String = ""
        Dim DefaultRecord As String = "5,10,25,50,100,250"
        Dim DefaultRecordTemp As String = ""
        Dim SampleLinkSource As String = ""
        ' Built-in label texts are literal and not encoded; only the custom replacements at the
        ' CUSTOM* reads pass through HtmlEncode.
        Dim ZipCheck As String = "ZIP Code"
        Dim DistanceCheck As String = ""
        Dim Miles As String = "miles"
        Dim Kilometers As String = "kilometers"
        Dim Go As String = "Go"
        Dim WithinCheck As String = "Search within"
        Dim NumberCheck As String = "Number records display"
        Dim ds As New DataSet
        Dim DefaultDistanceNo As Integer
        Dim DefaultRecordNo As Integer
        Dim DistancePieces() As String
        Dim Counter As Integer
        Dim RecordPieces() As String
        Try
            If Not Session("Configuration") Is Nothing Then
                ds = Session("Configuration")
                If ds.Tables(0).Rows.Count > 0 Then
                    ' The default radius picks the pre-selected option, and 0 leaves the range
                    ' checkbox unchecked; a negative value drops the whole distance row.
                    DefaultDistanceNo = GarreNex.DBNull(ds.Tables(0).Rows(0)("DEFAULTRADIUS"), False)
                    DefaultRecordNo = GarreNex.DBNull(ds.Tables(0).Rows(0)("DEFAULTMAXRECORD"), False)
                    ' Compared later with the exact text "miles"; any other value, including
                    ' empty, selects the kilometers label.
                    DistanceCheck = GarreNex.DBNull(ds.Tables(0).Rows(0)("MEASUREMENT"), True)
                    If Session("OldDatabase") = False Then
                        ' The range strings are not encoded as a whole; each piece is encoded when
                        ' written into its OPTION.
                        DefaultDistance = GarreNex.DBNull(ds.Tables(0).Rows(0)("CUSTOMDISTANCERANGE"), True)
                        DefaultRecord = GarreNex.DBNull(ds.Tables(0).Rows(0)("CUSTOMMAXRECORDRANGE"), True)
                        ZipCheck = Server.HtmlEncode(CStr(GarreNex.DBNull(ds.Tables(0).Rows(0)("CUSTOMZIPCODE"), True)))
                        Go = Server.HtmlEncode(CStr(GarreNex.DBNull(ds.Tables(0).Rows(0)("CUSTOMGO"), True)))
                        WithinCheck = Server.HtmlEncode(CStr(GarreNex.DBNull(ds.Tables(0).Rows(0)("CUSTOMDISTANCE"), True)))
                        NumberCheck = Server.HtmlEncode(CStr(GarreNex.DBNull(ds.Tables(0).Rows(0)("CUSTOMMAXRECORD"), True)))
                        Miles = Server.HtmlEncode(CStr(GarreNex.DBNull(ds.Tables(0).Rows(0)("CUSTOMMILES"), True)))
                        Kilometers = Server.HtmlEncode(CStr(GarreNex.DBNull(ds.Tables(0).Rows(0)("CUSTOMKILOMETERS"), True)))
                    End If
                    If DefaultDistanceNo >= 0 Then
                        If DefaultDistance <> "" Then
                            ' Split keeps empty and space-padded pieces, so "5,,10" yields an
                            ' empty middle piece.
                            DistancePieces = DefaultDistance.Split(","c)
                            If DistancePieces.Length <> 0 Then
                                For Counter = 0 To DistancePieces.Length - 1
                                    ' Integer-to-String comparison converts the piece to a number:
                                    ' with default 25 and "5,10,25", the third option gets
                                    ' SELECTED; an empty or non-numeric piece throws, which the
                                    ' Catch turns into an error line, and the controls stay unset.
                                    If DefaultDistanceNo = DistancePieces(Counter) Then
                                        DefaultDistanceTemp = DefaultDistanceTemp & "<OPTION SELECTED>" & Server.HtmlEncode(DistancePieces(Counter)) & "</OPTION>" & vbCrLf
                                    Else
                                        DefaultDistanceTemp = DefaultDistanceTemp & "<OPTION>" & Server.HtmlEncode(DistancePieces(Counter)) & "</OPTION>" & vbCrLf
                                    End If
                                Next
                                ' The row is built inside out: options first, then the SELECT
                                ' opener, then the checkbox cell placed in front of it.
                                DefaultDistanceTemp = "<TD><SELECT id=""range"" name=""range"" width=""80"">" & vbCrLf & DefaultDistanceTemp
                                ' With a default of 0 the checkbox starts unchecked, and no option
                                ' is marked unless the list itself contains 0.
                                If DefaultDistanceNo = 0 Then
                                    DefaultDistanceTemp = "<TR><TD><INPUT id=""chkRange"" type=""checkbox"" name=""chkRange"">" & WithinCheck & "</TD>" & vbCrLf & DefaultDistanceTemp
                                Else
                                    DefaultDistanceTemp = "<TR><TD><INPUT id=""chkRange"" type=""checkbox"" name=""chkRange"" checked=""true"">" & WithinCheck & "</TD>" & vbCrLf & DefaultDistanceTemp
                                End If
                                DefaultDistanceTemp = DefaultDistanceTemp & "</SELECT> "
                                ' The unit text sits after the closing SELECT inside the same
                                ' cell.
                                If DistanceCheck = "miles" Then
                                    DefaultDistanceTemp = DefaultDistanceTemp & Miles & vbCrLf
                                Else
                                    DefaultDistanceTemp = DefaultDistanceTemp & Kilometers & vbCrLf
                                End If
                                DefaultDistanceTemp = DefaultDistanceTemp & "</TD>" & vbCrLf
                                DefaultDistanceTemp = DefaultDistanceTemp & "</TR>" & vbCrLf
                            End If
                        End If
                    End If
                    ' Same scheme as the distance row, driven by the default max-record count and
                    ' its range string.
                    If DefaultRecordNo >= 0 Then
                        If DefaultRecord <> "" Then
                            RecordPieces = DefaultRecord.Split(","c)
                            If RecordPieces.Length <> 0 Then
                                For Counter = 0 To RecordPieces.Length - 1
                                    ' With default 10 and "5,10,25", the second option is marked
                                    ' SELECTED; non-numeric pieces throw, as in the distance loop.
                                    If DefaultRecordNo = RecordPieces(Counter) Then
                                        DefaultRecordTemp = DefaultRecordTemp & "<OPTION SELECTED>" & Server.HtmlEncode(RecordPieces(Counter)) & "</OPTION>" & vbCrLf
                                    Else
                                        DefaultRecordTemp = DefaultRecordTemp & "<OPTION>" & Server.HtmlEncode(RecordPieces(Counter)) & "</OPTION>" & vbCrLf
                                    End If
                                Next
                                DefaultRecordTemp = "<TD><SELECT id=""record"" name=""record"">" & vbCrLf & DefaultRecordTemp
                                If DefaultRecordNo = 0 Then
                                    DefaultRecordTemp = "<TR><TD><INPUT id=""chkRecord"" type=""checkbox"" name=""chkRecord"">" & NumberCheck & "</TD>" & vbCrLf & DefaultRecordTemp
                                Else
                                    DefaultRecordTemp = "<TR><TD><INPUT id=""chkRecord"" type=""checkbox"" name=""chkRecord"" checked=""true"">" & NumberCheck & "</TD>" & vbCrLf & DefaultRecordTemp
                                End If
                                DefaultRecordTemp = DefaultRecordTemp & "</SELECT>" & vbCrLf
                                DefaultRecordTemp = DefaultRecordTemp & "</TD>" & vbCrLf
                                DefaultRecordTemp = DefaultRecordTemp & "</TR>" & vbCrLf
                            End If
                        End If
                    End If
                    ' The script URL comes from the strScriptURL app setting; the form's onsubmit
                    ' calls storelocator, which this snippet does not define itself, so only that
                    ' script tag can supply outside code.
                    SampleLinkSource = "<script src=""" & System.Configuration.ConfigurationManager.AppSettings("strScriptURL") & """></script>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "<FORM onsubmit=""return storelocator(this);"" method=""post"">" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "<TABLE cellSpacing=""1"" cellPadding=""1"" width=""450"" border=""0"">" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "<TR>" & vbCrLf
                    ' The red asterisk marks zip as the one field always present; its input caps
                    ' entries at 8 characters.
                    SampleLinkSource = SampleLinkSource & "<TD width=""190"">" & ZipCheck & "<FONT color=""red"">*</FONT></TD>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "<TD><INPUT id=""zip"" type=""text"" maxLength=""8"" name=""zip"" size=""8""></TD>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "</TR>" & vbCrLf
                    ' Either row may be an empty string here, leaving a form with only the zip
                    ' field and the submit button.
                    SampleLinkSource = SampleLinkSource & DefaultDistanceTemp
                    SampleLinkSource = SampleLinkSource & DefaultRecordTemp
                    SampleLinkSource = SampleLinkSource & "<TR>" & vbCrLf
                    ' The customer's WebUserID travels in the pasted form as uid; single-company mode uses user 1.
                    SampleLinkSource += "<TD><INPUT id=""Hidden1"" type=""hidden"" value=""" & IIf(Application("Live") = True, Session("WebUserID"), 1) & """ name=""uid""></TD>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "<TD>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "<INPUT type=""submit"" value=""" & Go & """ ID=""Submit"" NAME=""Submit""></TD>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "</TR>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "<TR>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "<TD></TD>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "<TD></TD>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "</TR>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "</TABLE>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "<BR>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "Powered by <A href=""http://www.locator.example/"">EvtaDor™ Store Locator Live</A>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "<BR>" & vbCrLf
                    SampleLinkSource = SampleLinkSource & "</FORM>"
                    ' The TextBox encodes its content, so txtURL shows the markup to copy; the
                    ' Label writes Text as-is, so lblURL renders the same form as a live preview.
                    txtURL.Text = SampleLinkSource
                    lblURL.Text = SampleLinkSource
                End If
            End If
        Catch ex As Exception
            ' The exception message is written straight into the page output, ahead of the normal
            ' markup.
            Response.Write("BindURL-" & ex.Message)
        Finally
            DefaultDistanceNo = Nothing
            DefaultRecordNo = Nothing
            DefaultDistance = Nothing
            DistancePieces = Nothing
            DefaultDistanceTemp = Nothing
            DefaultRecord = Nothing
            RecordPieces = Nothing
            DefaultRecordTemp = Nothing
            SampleLinkSource = Nothing
            ZipCheck = Nothing
            DistanceCheck = Nothing
            Go = Nothing
            Counter = Nothing
            ds.Dispose()
        End Try
    End Sub
End Class
