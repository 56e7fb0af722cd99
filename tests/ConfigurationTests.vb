Imports Jint
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>The locator's settings (live_Configuration.aspx) and labels (keyword.aspx) for user 1, as the locator, the preview and the snippet show them.</summary>
Public Class ConfigurationTests

    ''' <summary>
    ''' The column name is joined straight into the SQL, so only the tests' fixed column names are
    ''' passed.
    ''' </summary>
    Friend Shared Function Setting(ByVal column As String) As Object
        Return Db.Scalar("SELECT " & column & " FROM CONFIGURATION_TABLE WHERE USERID = 1")
    End Function

    Private Shared Function Value(ByVal b As Browser, ByVal id As String) As String
        ' The pattern needs the value attribute to come before the id in the tag, as the page
        ' renders it.
        Return WebUtility.HtmlDecode(Regex.Match(b.Html, "value=""([^""]*)""[^>]*id=""" & id & """").Groups(1).Value)
    End Function

    Private Shared Function Selected(ByVal b As Browser, ByVal id As String) As String
        ' This takes the first option marked selected="selected" after the element with this id,
        ' and expects "selected" to come before "value" in the tag.
        Return Regex.Match(b.Html, "id=""" & id & """>.*?selected=""selected"" value=""([^""]*)""", RegexOptions.Singleline).Groups(1).Value
    End Function

    <Fact>
    Public Sub SavedRadiusUnitCaptionAndMessageShowOnTheLocatorThePreviewAndTheSnippet()
        ' Each setting is saved by position and restored in the Finally block; saved(4) is
        ' CUSTOMDISTANCERANGE.
        Dim columns = {"DEFAULTRADIUS", "CUSTOMMILES", "CUSTOMGO", "MSGZIPCODEEMPTY", "CUSTOMDISTANCERANGE"}
        Dim saved = columns.Select(AddressOf Setting).ToArray()
        ' A store at 00612 for user 1 is later expected 15.52 units from 00601.
        Db.Execute("INSERT INTO STORE_TABLE (NAME, ZIPCODE, USERID) VALUES ('cf-store', '00612', 1)")
        Try
            Dim b = StoreTests.SignedIn()
            ' An empty custom range of distances offers the fixed one.
            Db.Execute("UPDATE CONFIGURATION_TABLE SET CUSTOMDISTANCERANGE = '' WHERE USERID = 1")
            b.Get("live_Configuration.aspx")
            b.Post("btnSubmit", "ddlRadius", "25")
            Assert.Equal("Status: New information updated.", b.Text("lblMessage"))
            Db.Execute("UPDATE CONFIGURATION_TABLE SET CUSTOMDISTANCERANGE = ? WHERE USERID = 1", saved(4))
            b = StoreTests.SignedIn()
            b.Get("keyword.aspx")
            b.Post("btnSave", "txtMiles", "cf-miles", "txtGo", "cf-go", "txtMsgZIPCodeEmpty", "cf: no ZIP")
            Assert.Equal("Status: Custom keyword updated.", b.Text("lblMessage"))

            b.Get("preview.aspx")
            Assert.Equal("25", Selected(b, "Preview1_ddlMiles"))
            Assert.Equal("cf-miles", b.Text("Preview1_lblMeasurement"))
            ' An empty ZIP code on the preview shows the custom empty-ZIP message just saved.
            b.Post("Preview1$btnZipCode", "Preview1$txtZIPCode", "")
            Assert.Equal("cf: no ZIP", b.Text("Preview1_lblMessage"))

            b.Get("samplecode.aspx")
            Dim snippet = b.Text("txtURL")
            ' The fixed range lists 50 right after 25, and the saved 25 is the selected option.
            Assert.Contains("<OPTION SELECTED>25</OPTION>" & vbCrLf & "<OPTION>50</OPTION>", snippet)
            Assert.Contains("</SELECT> cf-miles", snippet)
            Assert.Contains("<INPUT id=""Hidden1"" type=""hidden"" value=""1"" name=""uid"">", snippet)
            Assert.Contains("<INPUT type=""submit"" value=""cf-go""", snippet)

            ' The snippet loads the site's own script from the configured address.
            Dim script = Regex.Match(snippet, "<script src=""([^""]*)""></script>").Groups(1).Value
            ' The script address is the single-company site root plus script/storelocator.js.
            Assert.Equal(Browser.SingleSite & "script/storelocator.js", script)
            Dim v As New Browser()
            v.Get("locator.aspx")
            Assert.Equal("25", Selected(v, "Locator1_ddlMiles"))
            Assert.Equal("cf-go", Value(v, "Locator1_btnZipCode"))
            v.Post("Locator1$btnZipCode")
            Assert.Equal("cf: no ZIP", v.Text("Locator1_lblMessage"))

            ' A visitor submits the snippet on the customer's page: the script, run there, sends the visitor to the
            ' locator with the position of the chosen distance (5 here), or -1 once its box is unchecked.
            Dim customerPage As New Engine()
            ' A Jint engine stands in for the customer's page: window.location starts empty so the
            ' script's navigation can be read back, and getElementsByTagName returns one element
            ' carrying the script's real src.
            customerPage.Execute("var window = { location: {} }, document = { getElementsByTagName: function () { return [{ src: '" & script & "' }]; } };")
            customerPage.Execute(v.Get(script))
            ' Distance index 0 and record index 2 become range=0 and record=2 in the address, and
            ' uid comes from the hidden field.
            customerPage.Execute("var form = { zip: { value: '00601' }, chkRange: { checked: true }, range: { selectedIndex: 0 }, chkRecord: { checked: true }, record: { selectedIndex: 2 }, uid: { value: '1' } };")
            ' The function returns false after setting window.location.href.
            Assert.False(customerPage.Evaluate("storelocator(form)").AsBoolean())
            Dim href = customerPage.Evaluate("window.location.href").AsString()
            Assert.Equal(Browser.SingleSite & "locator.aspx?zip=00601&range=0&record=2&uid=1", href)
            v.Get(href)
            ' Index 0 is 5 units, so the store 15.52 away is left out; with the box unchecked the
            ' range is -1, and the store is listed with its distance and the custom unit.
            Assert.DoesNotContain(">cf-store<BR></span>", v.Html)
            customerPage.Execute("form.chkRange.checked = false; storelocator(form);")
            v.Get(customerPage.Evaluate("window.location.href").AsString())
            Assert.Contains(">cf-store<BR></span>", v.Html)
            Assert.Contains(">15.52 cf-miles</span>", v.Html)
        Finally
            ' Every saved column is written back and the test store removed, even when an
            ' assertion failed.
            For i = 0 To columns.Length - 1
                Db.Execute("UPDATE CONFIGURATION_TABLE SET " & columns(i) & " = ? WHERE USERID = 1", saved(i))
            Next
            Db.Execute("DELETE FROM STORE_TABLE WHERE NAME LIKE 'cf-%'")
        End Try
    End Sub

    <Fact>
    Public Sub SettingsPagesShowTheirValidationMessagesAndRestoreDefaultsWithoutSaving()
        ' A session that has not signed in reads the labels from the database.
        Dim b As New Browser()
        b.Get("keyword.aspx")
        Assert.Equal(Setting("CUSTOMGO").ToString(), Value(b, "txtGo"))
        b = StoreTests.SignedIn()
        b.Get("keyword.aspx")
        Assert.Equal(Setting("CUSTOMGO").ToString(), Value(b, "txtGo"))
        ' An empty Go caption fails the all-fields check before the ranges are checked.
        b.Post("btnSave", "txtGo", "")
        Assert.Equal("Please fill in all the fields.", b.Text("lblMessage"))
        ' The range boxes take one number per line, so "5,10" is refused as not numeric, while the
        ' stored setting joins the numbers with commas.
        b.Post("btnSave", "txtGo", "Go", "txtDistanceRange", "5,10")
        Assert.Equal("Please fill in Range of distances as numeric.", b.Text("lblMessage"))
        b.Post("btnSave", "txtDistanceRange", "5", "txtMaxRecordRange", "ten")
        Assert.Equal("Please fill in Range of number of records as numeric.", b.Text("lblMessage"))
        ' btnDefault fills the boxes with the default list, one number per line, and the stored
        ' value is expected to equal that list.
        b.Post("btnDefault")
        Assert.Equal("5" & vbCrLf & "10" & vbCrLf & "25" & vbCrLf & "50" & vbCrLf & "100" & vbCrLf & "250", b.Text("txtMaxRecordRange"))
        Assert.Equal("5,10,25,50,100,250", Setting("CUSTOMMAXRECORDRANGE"))

        b.Get("live_Configuration.aspx")
        ' The empty heading is refused, and the stored heading stays non-empty.
        b.Post("btnSubmit", "txtHeadingText", "")
        Assert.Equal("Heading text cannot be empty.", b.Text("lblMessage"))
        Assert.NotEqual("", Setting("HEADINGTEXT"))
        ' btnDefault replaces the typed 7 with the default 50 on the page, while the stored
        ' front-end maximum is expected to stay 10.
        b.Post("btnDefault", "txtFrontEndMax", "7")
        Assert.Equal("50", Value(b, "txtFrontEndMax"))
        Assert.Equal("Store Locator", Value(b, "txtHeadingText"))
        Assert.Equal(10, Setting("FRONTENDMAXRECORD"))
    End Sub
End Class
