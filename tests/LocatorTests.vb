Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>The visitors' locator (locator.aspx hosting StoreLocatorControl) and the admin's preview, on user 1's stores.</summary>
Public Class LocatorTests
    Implements IDisposable

    ''' <summary>Distance order from 00601: b 0, a 15.52, c 30.8, then ten z at 35.11 miles.</summary>
    Public Sub New()
        ' Runs the cleanup first so that rows left by an earlier run that stopped early are
        ' removed, and the counts and orders asserted below stay exact.
        Dispose()
        ' Store lt-b sits at the searched ZIP, so its distance is 0, and the three different ZIPs
        ' give the fixed order b, a, c at the head of the results.
        Db.Execute("INSERT INTO STORE_TABLE (NAME, ZIPCODE, CITY, STATE, USERID) VALUES ('lt-a', '00612', 'Arecibo', 'PR', 1), ('lt-b', '00601', 'Adjuntas', 'PR', 1), ('lt-c', '00603', 'Aguadilla', 'PR', 1)")
        ' Ten stores share one ZIP at the largest distance, so together with the three above they
        ' overflow a first page of ten and some of them reach page 2.
        For i = 1 To 10
            Db.Execute("INSERT INTO STORE_TABLE (NAME, ZIPCODE, CITY, STATE, USERID) VALUES (?, '00646', 'Dorado', 'PR', 1)", "lt-z" & i)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The 'lt-' prefix limits the delete to this class's rows, so other stores of user 1 stay
        ' in place.
        Db.Execute("DELETE FROM STORE_TABLE WHERE NAME LIKE 'lt-%'")
    End Sub

    Private Shared Function Cells(ByVal b As Browser, ByVal label As String) As String()
        ' Captures the text of each element whose id ends in _label_N, in page order; for example,
        ' id="x_lblIDistance_3">15.52 Miles yields "15.52 Miles". When the label is absent, the
        ' array is empty.
        Return Regex.Matches(b.Html, "_" & label & "_\d+"">([^<]*)").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    ''' <summary>The grid's rows of this test's stores, as "name distance" (other stores of user 1 may be listed too).</summary>
    Private Shared Function Rows(ByVal b As Browser) As String()
        ' Maps each grid row index to its distance text; ToDictionary throws if a page repeats a
        ' row index.
        Dim distance = Regex.Matches(b.Html, "_lblIDistance_(\d+)"">([^<]*)").Cast(Of Match)().ToDictionary(Function(m) m.Groups(1).Value, Function(m) m.Groups(2).Value)
        ' Keeps only the lt- names and joins each one to the distance with the same row index.
        ' Trim drops the trailing space when the distance is empty, so a city search row becomes
        ' "lt-a" rather than "lt-a ". A name row without a matching distance label throws
        ' KeyNotFoundException.
        Return Regex.Matches(b.Html, "_lblIName_(\d+)"">(lt-[^<]*)").Cast(Of Match)().Select(Function(m) (m.Groups(2).Value & " " & distance(m.Groups(1).Value)).Trim()).ToArray()
    End Function

    ''' <summary>Clicks the grid's pager link to page 2.</summary>
    Private Shared Sub PageTwo(ByVal b As Browser)
        ' Posts the form with __EVENTTARGET set to the pager link's target, which is what the
        ' link's __doPostBack call would send.
        b.Post("", "__EVENTTARGET", StoreTests.PageLink(b, "2"))
    End Sub

    <Fact>
    Public Sub VisitorUrlListsTheNearestStoresFirstWithDistancesAndPagesOn()
        Dim v As New Browser()
        ' With zip and uid on the query string, the results appear on the first GET, with no
        ' postback.
        v.Get("locator.aspx?zip=00601&uid=1")
        Assert.Contains("component is unregistered", v.Html)
        ' Only the first three rows are checked, because other stores of user 1 may follow them.
        Assert.Equal({"lt-b 0 Miles", "lt-a 15.52 Miles", "lt-c 30.8 Miles"}, Rows(v).Take(3))
        ' Counts every distance cell on the page, not only the lt- rows, so this checks that the
        ' page is full at ten.
        Assert.Equal(10, Cells(v, "lblIDistance").Length)
        PageTwo(v)
        Assert.Contains("35.11 Miles", Cells(v, "lblIDistance"))
    End Sub

    <Fact>
    Public Sub CityStateSearchFindsBySubstringAndEmptySearchesShowTheConfiguredMessages()
        Dim v As New Browser()
        v.Get("locator.aspx?uid=1")
        ' Switches the control to its city/state search before btnCity is posted.
        v.Post("", "__EVENTTARGET", "Locator1$hplAdvance")
        v.Post("Locator1$btnCity", "Locator1$txtCity", "", "Locator1$txtState", "")
        Assert.Equal(ConfigurationTests.Setting("MSGMISSINGPARAM").ToString(), v.Text("Locator1_lblMessage"))
        ' The search matches on substrings: "recib" matches Arecibo and "P" matches PR. Adjuntas,
        ' Aguadilla and Dorado don't contain "recib", so only lt-a is left.
        v.Post("Locator1$btnCity", "Locator1$txtCity", "recib", "Locator1$txtState", "P")
        Assert.Equal({"lt-a"}, Rows(v))

        v.Post("", "__EVENTTARGET", "Locator1$hplBasic")
        ' ZIP 99999 is expected to find no stores, so the empty-result message shows and the grid
        ' has no name cells.
        v.Post("Locator1$btnZipCode", "Locator1$txtZIPCode", "99999")
        Assert.Equal(ConfigurationTests.Setting("MSGRESULTEMPTY").ToString(), v.Text("Locator1_lblMessage"))
        Assert.Empty(Cells(v, "lblIName"))
    End Sub

    <Fact>
    Public Sub NonNumericUserIdRangeOrCountIsReportedAsText()
        ' The bad value 1<2 should appear only HTML-encoded and in quotes inside the conversion
        ' error. The DoesNotContain checks below confirm that the raw text is never echoed.
        Dim quoted = "&quot;1&lt;2&quot;"
        Dim v As New Browser()
        ' %3C decodes to "<", so range becomes "1<2" and fails conversion while the query string
        ' is bound.
        v.Get("locator.aspx?zip=00601&uid=1&range=1%3C2")
        Assert.Contains("BindQueryString-Conversion from string " & quoted, v.Html)
        ' A bad uid doesn't fail the GET; the error appears once a search binds the stores.
        v.Get("locator.aspx?uid=1%3C2")
        v.Post("Locator1$btnZipCode", "Locator1$txtZIPCode", "00601")
        Assert.Contains("BindStoreLocator-Conversion from string " & quoted, v.Html)
        v.Post("", "__EVENTTARGET", "Locator1$hplAdvance")
        v.Post("Locator1$btnCity", "Locator1$txtCity", "djunt")
        Assert.Contains("BindStoreLocatorAdvanced-Conversion from string " & quoted, v.Html)
        Assert.DoesNotContain("""1<2""", v.Html)

        v.Get("preview.aspx?zip=00601&uid=1&record=1%3C2")
        Assert.Contains("BindQueryString-Conversion from string " & quoted, v.Html)
        Assert.DoesNotContain("""1<2""", v.Html)
    End Sub

    <Fact>
    Public Sub PreviewWithoutSignInSearchesTheCityOfItsAddress()
        Dim v As New Browser()
        ' Without sign-in, uid picks the user, and "djunt" matches only Adjuntas.
        v.Get("preview.aspx?city=djunt&uid=1")
        Assert.Equal({"lt-b"}, Rows(v))
    End Sub

    <Fact>
    Public Sub PreviewSearchesByZipWithRadiusCountSortMapLinksByCityAndPagesOn()
        ' The preview runs as the signed-in admin, so no uid is passed.
        Dim b = StoreTests.SignedIn()
        b.Get("preview.aspx")
        b.Post("Preview1$btnZipCode", "Preview1$txtZIPCode", "00601", "Preview1$ddlRecords", "5")
        Assert.Equal(5, Cells(b, "lblIName").Length)
        ' A 25-mile radius keeps b (0) and a (15.52) but drops c (30.8) and the z stores (35.11).
        ' The record count of 50 removes the earlier cap of 5.
        b.Post("Preview1$btnZipCode", "Preview1$ddlMiles", "25", "Preview1$ddlRecords", "50")
        Assert.Equal({"lt-b 0 Miles", "lt-a 15.52 Miles"}, Rows(b))
        ' The map link is built from city, state and ZIP, with a space after q=.
        Assert.Contains("href=""http://map.google.com/?q= Adjuntas PR 00601"" target=""_blank"">Show Map</a>", b.Html)
        ' Sorting by name puts lt-a before lt-b, even though b is nearer.
        b.Post("", "__EVENTTARGET", "Preview1$ddlSort", "Preview1$ddlSort", "Name")
        Assert.Equal({"lt-a 15.52 Miles", "lt-b 0 Miles"}, Rows(b))

        b.Post("", "__EVENTTARGET", "Preview1$hplAdvance")
        b.Post("Preview1$btnCity", "Preview1$txtCity", "djunt")
        Assert.Equal({"lt-b"}, Rows(b))

        b.Post("", "__EVENTTARGET", "Preview1$hplBasic")
        ' A 50-mile radius takes in all thirteen stores, more than one page of ten.
        b.Post("Preview1$btnZipCode", "Preview1$ddlMiles", "50")
        Assert.Equal(10, Cells(b, "lblIName").Length)
        PageTwo(b)
        Assert.Contains("35.11 Miles", Cells(b, "lblIDistance"))
    End Sub
End Class
