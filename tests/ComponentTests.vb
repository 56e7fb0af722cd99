Imports System.Xml
Imports StoreLocator
Imports Xunit

''' <summary>The library's three calls, as a caller uses them, on the single-company database.</summary>
Public Class ComponentTests
    Implements IDisposable

    ''' <summary>
    ''' Stores added under user 9001 stay apart from user 1's own rows; the cleanup covers user 1
    ''' too because one test adds stores there.
    ''' </summary>
    Private Const User As Integer = 9001

    Public Sub New()
        ' Only rows named "ct-..." are removed, both before and after each test.
        Db.Execute("DELETE FROM STORE_TABLE WHERE USERID IN (1, 9001) AND NAME LIKE 'ct-%'")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Execute("DELETE FROM STORE_TABLE WHERE USERID IN (1, 9001) AND NAME LIKE 'ct-%'")
    End Sub

    Private Shared Sub AddStore(ByVal name As String, ByVal zip As String, Optional ByVal preferred As Integer = 0, Optional ByVal hidden As Integer = 0,
                                Optional ByVal category As String = "", Optional ByVal userid As Integer = User, Optional ByVal city As String = "Adjuntas", Optional ByVal state As String = "PR")
        ' Each store is placed in country US, in Adjuntas, PR, unless city and state are given;
        ' the "ct-" prefix lets the cleanup find it.
        Db.Execute("INSERT INTO STORE_TABLE (NAME, ZIPCODE, CITY, STATE, COUNTRY, CATEGORIES, PREFERRED, HIDDEN, USERID) VALUES (?, ?, ?, ?, 'US', ?, ?, ?, ?)",
                   "ct-" & name, zip, city, state, category, preferred, hidden, userid)
    End Sub

    ''' <summary>The STORE rows of a returned XML document: name and distance, in their order.</summary>
    Private Shared Function Rows(ByVal xml As String) As List(Of String)
        ' An empty string, which a search that finds nothing returns, gives an empty list. Each
        ' child with a NAME becomes "name@distance" with the prefix removed; children without NAME
        ' are skipped.
        Dim result As New List(Of String)
        If xml = "" Then Return result
        Dim doc As New XmlDocument()
        doc.LoadXml(xml)
        For Each node As XmlNode In doc.DocumentElement.ChildNodes
            ' The code expects a DISTANCE element wherever there is a NAME.
            If node("NAME") IsNot Nothing Then result.Add(node("NAME").InnerText.Replace("ct-", "") & "@" & node("DISTANCE").InnerText)
        Next
        Return result
    End Function

    Private Shared Function Names(ByVal xml As String) As String
        Return String.Join(",", Rows(xml).ConvertAll(Function(r) r.Split("@"c)(0)))
    End Function

    <Fact>
    Public Sub ZipSearchListsPreferredFirstThenNearestAndCutsByRadiusNumberAndCategory()
        AddStore("arecibo", "00612")
        AddStore("aguadilla", "00603")
        AddStore("adjuntas", "00601")
        AddStore("boston", "02108", preferred:=1, category:="outlet")
        AddStore("aguada", "00602", preferred:=1)
        AddStore("hidden", "00601", hidden:=1)
        AddStore("nowhere", "99999")

        ' Passing 0 for both count and radius lists all six visible stores: the hidden one is left
        ' out, the two preferred stores come first, and the rest follow nearest first, from
        ' adjuntas at 0.
        Dim xml = Component.GetStoreLocator("00601", 0, 0, "", User), all = Rows(xml)
        Assert.Equal("aguada,boston,adjuntas,arecibo,aguadilla,nowhere", Names(xml))
        Assert.Equal("adjuntas@0", all(2))
        ' A ZIP code with no coordinates, such as 99999, is expected to get distance 9999 and so
        ' sort last.
        Assert.Equal("nowhere@9999", all(5))
        ' arecibo (00612) is expected to lie between 15 and 30 units from 00601.
        Assert.InRange(Double.Parse(all(3).Split("@"c)(1), Globalization.CultureInfo.InvariantCulture), 15, 30)

        ' The radius cut keeps the preferred store first, though it is farther than the others.
        Assert.Equal("aguada,adjuntas,arecibo,aguadilla", Names(Component.GetStoreLocator("00601", 0, 60, "", User)))
        ' A count of 2 keeps only the first two rows, which are the two preferred stores. The
        ' radius of 60 above drops boston and the store with the unknown ZIP code.
        Assert.Equal("aguada,boston", Names(Component.GetStoreLocator("00601", 2, 0, "", User)))
        ' The category is passed wrapped in single quotes, and only the store tagged outlet is
        ' returned.
        Assert.Equal("boston", Names(Component.GetStoreLocator("00601", 0, 0, "'outlet'", User)))
        ' An empty ZIP code returns an empty string, not an empty document.
        Assert.Equal("", Component.GetStoreLocator("", 0, 0, "", User))

        ' A six-character postal code stored without its space, and with blanks around it, is found at its distance.
        AddStore("ottawa", " K1A0B1 ")
        ' The stored code " K1A0B1 " is expected to match the search "K1A 0B1" at distance 0, so
        ' blanks around it and the inner space are ignored.
        Assert.Contains("ottawa@0", Rows(Component.GetStoreLocator("K1A 0B1", 0, 0, "", User)))
    End Sub

    ''' <summary>xml mode, in an application domain of its own with that configuration: the stores come from the file
    ''' that the Access store setting names, and their coordinates from the Access ZIP code database.</summary>
    <Fact>
    Public Sub XmlModeSearchesTheStoreFileWithTheZipCodeDatabase()
        ' Both files are written into the test binaries' directory, which becomes the new domain's
        ' ApplicationBase.
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        IO.File.WriteAllText(IO.Path.Combine(dir, "ct-stores.xml"), "<STORELOCATOR><STORE><NAME>ct-boston</NAME><ZIPCODE>02108</ZIPCODE><PREFERRED>0</PREFERRED></STORE>" &
                             "<STORE><NAME>ct-ny</NAME><ZIPCODE>10001</ZIPCODE><PREFERRED>0</PREFERRED></STORE></STORELOCATOR>")
        ' The settings switch the library to xml mode, name the store file, and point the ZIP code
        ' connection at the same database the tests use.
        IO.File.WriteAllText(IO.Path.Combine(dir, "ct-xml.config"), "<configuration><appSettings><add key=""StrConnType"" value=""xml"" />" &
                             "<add key=""StrConnStoreLocatorAccess"" value=""/ct-stores.xml"" /><add key=""strConnEvtaDorAccess"" value=""" & Db.Connection() & """ /></appSettings></configuration>")
        ' The library reads its settings through the domain's configuration file, so a separate
        ' domain lets this test use ct-xml.config without touching the test domain's own settings.
        Dim domain = AppDomain.CreateDomain("xml", Nothing, New AppDomainSetup With {.ApplicationBase = dir, .ConfigurationFile = IO.Path.Combine(dir, "ct-xml.config")})
        Try
            ' DoCallBack runs the shared method inside the new domain, and the results return as
            ' strings through SetData and GetData.
            domain.DoCallBack(AddressOf SearchNear10001)
            Dim listed = Rows(CStr(domain.GetData("stores")))
            ' The store at 10001 is the searched code itself, so it comes first at 0; boston comes
            ' second at a distance in the hundreds starting with 1.
            Assert.Equal("ny@0", listed(0))
            Assert.StartsWith("boston@1", listed(1))
            Assert.InRange(Double.Parse(CStr(domain.GetData("distance")), Globalization.CultureInfo.InvariantCulture), 180, 200)
        Finally
            ' The domain is unloaded even when an assertion fails; the two written files are left
            ' in place.
            AppDomain.Unload(domain)
        End Try
    End Sub

    Private Shared Sub SearchNear10001()
        ' The one-argument overload is used, which takes only the ZIP code.
        AppDomain.CurrentDomain.SetData("stores", Component.GetStoreLocator("10001"))
        AppDomain.CurrentDomain.SetData("distance", Component.DistanceBetweenZipCode("10001", "02108"))
    End Sub

    <Fact>
    Public Sub ShortOverloadsSearchUserOne()
        ' The short overloads are expected to search user 1, so the store under 9001 must not
        ' appear.
        AddStore("own", "00601", userid:=1)
        AddStore("other", "00601")
        Assert.Contains("ct-own", Component.GetStoreLocator("00601"))
        Assert.DoesNotContain("ct-other", Component.GetStoreLocator("00601", 5, 100))
        ' The state-and-city overload matches "Adjun" as part of the city name Adjuntas.
        Assert.Contains("ct-own", Component.GetStoreLocator("PR", "Adjun"))
    End Sub

    <Fact>
    Public Sub UnregisteredCopyMasksNamesFromTheEleventhRowOn()
        ' Twelve stores share the searched ZIP code, two more than the ten rows the masking starts
        ' after.
        For i = 1 To 12
            AddStore("s" & i.ToString("00"), "00601")
        Next
        Dim listed = Rows(Component.GetStoreLocator("00601", 0, 0, "", User))
        Assert.Equal(12, listed.Count)
        Assert.All(listed.Take(10), Sub(n) Assert.StartsWith("s", n))
        ' Rows eleven and twelve are still listed, but their names are replaced by the trial
        ' message.
        Assert.All(listed.Skip(10), Sub(n) Assert.StartsWith("Sorry, this field has been disabled in the trial version.", n))
    End Sub

    <Fact>
    Public Sub StateAndCitySearchMatchesSubstringsAndCutsByNumber()
        ' "york" finds New York whatever the case, and "M" finds the MA store, so both state and
        ' city match on a substring. The hidden store is never listed, a count of 1 cuts the two
        ' "o" matches to one, and empty state and city give "".
        AddStore("ny", "10001", city:="New York", state:="NY")
        AddStore("boston", "02108", city:="Boston", state:="MA")
        AddStore("hidden", "10001", hidden:=1, city:="New York", state:="NY")
        Assert.Equal("ny", Names(Component.GetStoreLocator("", "york", 0, "", User)))
        Assert.Equal("boston", Names(Component.GetStoreLocator("M", "", 0, "", User)))
        Assert.Single(Rows(Component.GetStoreLocator("", "o", 1, "", User)))
        Assert.Equal("", Component.GetStoreLocator("", "", 0, "", User))
    End Sub

    <Fact>
    Public Sub DistanceBetweenZipCodesUsesTheConfiguredUnit()
        ' Only the first row's unit is saved, while the updates below change every row; the
        ' Finally block writes that one saved value back to all rows.
        Dim unit = Db.Scalar("SELECT MEASUREMENT FROM CONFIGURATION_TABLE LIMIT 1")
        Try
            Db.Execute("UPDATE CONFIGURATION_TABLE SET MEASUREMENT = 'Miles'")
            Dim miles = Double.Parse(Component.DistanceBetweenZipCode("10001", "02108"))
            Assert.InRange(miles, 180, 200)
            ' Blanks around either ZIP code are expected to give the same distance.
            Assert.Equal(miles, Double.Parse(Component.DistanceBetweenZipCode(" 10001", "02108 ")))
            Db.Execute("UPDATE CONFIGURATION_TABLE SET MEASUREMENT = 'kilometers'")
            ' Kilometres are expected to be about 1.61 times the miles, so the check allows 1.6 to
            ' 1.62.
            Assert.InRange(Double.Parse(Component.DistanceBetweenZipCode("10001", "02108")), miles * 1.6, miles * 1.62)
        Finally
            Db.Execute("UPDATE CONFIGURATION_TABLE SET MEASUREMENT = ?", unit)
        End Try
        Db.Execute("DELETE FROM EVTADORPREMIUM WHERE ZIP_CODE = 'T0000'")
        ' A code stored at latitude and longitude 0, 0 is expected to be reported as "<code> Not
        ' Found" in either position.
        Db.Execute("INSERT INTO EVTADORPREMIUM (ZIP_CODE, LATITUDE, LONGITUDE) VALUES ('T0000', 0, 0)")
        Assert.Equal("T0000 Not Found", Component.DistanceBetweenZipCode("T0000", "10001"))
        Assert.Equal("T0000 Not Found", Component.DistanceBetweenZipCode("10001", "T0000"))
        Db.Execute("DELETE FROM EVTADORPREMIUM WHERE ZIP_CODE = 'T0000'")
        ' An unknown code, the same code twice, or an empty code all give plain "Not Found", not a
        ' distance of 0.
        Assert.Equal("Not Found", Component.DistanceBetweenZipCode("99999", "10001"))
        Assert.Equal("Not Found", Component.DistanceBetweenZipCode("10001", "10001"))
        Assert.Equal("Not Found", Component.DistanceBetweenZipCode("", "10001"))
    End Sub
End Class
