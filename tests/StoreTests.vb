Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>The stores of user 1 through the single-company site: list, add/edit/delete, import, ZIP code upload.</summary>
Public Class StoreTests
    Implements IDisposable

    Public Sub New()
        ' Removes st- rows left by an earlier run, so each test starts without them.
        Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Execute("DELETE FROM STORE_TABLE WHERE NAME LIKE 'st-%'")
    End Sub

    Friend Shared Function SignedIn() As Browser
        ' Signs in as the admin; LocatorTests and SignInTests also use this helper.
        Dim b As New Browser()
        b.SignIn("admin", "admin123")
        Return b
    End Function

    ''' <summary>The UniqueID of a button in the grid row that shows the given text in a cell.</summary>
    Friend Shared Function RowButton(ByVal b As Browser, ByVal cell As String, ByVal button As String) As String
        ' Splits the page at each "<tr" and takes the first piece that holds the text as a whole
        ' cell content, >text<. First throws if no row matches.
        Dim row = b.Html.Split({"<tr"}, StringSplitOptions.None).First(Function(r) r.Contains(">" & cell & "<"))
        ' Returns the name attribute that ends in $button, which is the control's UniqueID that a
        ' post must send.
        Return Regex.Match(row, "name=""([^""]*\$" & button & ")""").Groups(1).Value
    End Function

    ''' <summary>The __EVENTTARGET of the grid pager's link to the given page.</summary>
    Friend Shared Function PageLink(ByVal b As Browser, ByVal page As String) As String
        ' Pager links call __doPostBack with quotes encoded as &#39;. This captures the target of
        ' the link whose text is the page number, or "" if there is none.
        Return Regex.Match(b.Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">" & page & "<").Groups(1).Value
    End Function

    Private Shared Function Listed(ByVal b As Browser) As String
        ' Joins the st- cells in page order, for example "st-a,st-b".
        Return String.Join(",", Regex.Matches(b.Html, "<td>(st-[^<]*)</td>").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
    End Function

    <Fact>
    Public Sub StoreIsAddedFoundEditedAndDeleted()
        Dim b = SignedIn()
        b.Get("storemaintenance.aspx")
        b.Post("btnAddStore")
        Assert.EndsWith("/storeupdate.aspx", b.Url.AbsolutePath)
        ' No country is posted, yet the query below expects US. The value "on" checks the
        ' Preferred box.
        b.Post("btnSubmit", "txtZipCode", "00603", "txtName", "st-new", "txtCity", "Aguadilla", "txtCategories", "outlet", "txtCustom1", "c1", "chkPreferred", "on")
        Assert.EndsWith("/storemaintenance.aspx", b.Url.AbsolutePath)
        Assert.Equal("st-new", Listed(b))
        Dim id = Db.Scalar("SELECT ID FROM STORE_TABLE WHERE NAME = 'st-new' AND USERID = 1 AND COUNTRY = 'US' AND CATEGORIES = 'outlet' AND CUSTOM1 = 'c1' AND PREFERRED = 1 AND HIDDEN = 0")
        Assert.NotNull(id)
        ' The new store shows up at once on the example page, which needs no sign-in.
        Assert.Contains("<NAME>st-new</NAME>", New Browser().Get("WebForm1.aspx"))

        b.Post(RowButton(b, "st-new", "btnEdit"))
        Assert.Equal("/storeupdate.aspx?id=" & id.ToString(), b.Url.PathAndQuery)
        ' Only the name and Hidden are changed. The query below checks that ZIP, category, custom
        ' field and Preferred kept their loaded values.
        b.Post("btnSubmit", "txtName", "st-edited", "chkHidden", "on")
        Assert.EndsWith("/storemaintenance.aspx", b.Url.AbsolutePath)
        Assert.Equal(1, CInt(Db.Scalar("SELECT COUNT(*) FROM STORE_TABLE WHERE ID = ? AND NAME = 'st-edited' AND ZIPCODE = '00603' AND CATEGORIES = 'outlet' AND CUSTOM1 = 'c1' AND PREFERRED = 1 AND HIDDEN = 1", id)))

        b.Post(RowButton(b, "st-edited", "btnDelete"))
        Assert.Equal("Status: Store deleted.", b.Text("lblMessage"))
        Assert.Equal("", Listed(b))
        Assert.Equal(0, CInt(Db.Scalar("SELECT COUNT(*) FROM STORE_TABLE WHERE ID = ?", id)))
    End Sub

    <Fact>
    Public Sub StoreListWithoutAConfigurationRowKeepsTheGridsOwnLook()
        Db.Execute("INSERT INTO STORE_TABLE (NAME, ZIPCODE, USERID) VALUES ('st-plain', '00601', 1)")
        ' Copies the configuration into a table of its own before emptying it. The Finally block
        ' puts the rows back and drops the copy.
        Db.Execute("CREATE TABLE st_configuration AS SELECT * FROM CONFIGURATION_TABLE")
        Try
            Db.Execute("DELETE FROM CONFIGURATION_TABLE")
            Dim b As New Browser()
            ' The list is fetched without signing in, while no configuration row exists. It must
            ' still list the store and show no Item_Bound- error.
            b.Get("storemaintenance.aspx")
            Assert.Equal("st-plain", Listed(b))
            Assert.DoesNotContain("Item_Bound-", b.Html)
        Finally
            Db.Execute("INSERT INTO CONFIGURATION_TABLE SELECT * FROM st_configuration")
            Db.Execute("DROP TABLE st_configuration")
        End Try
    End Sub

    <Fact>
    Public Sub StoreFormShowsWhyItDidNotSave()
        Dim b = SignedIn()
        b.Get("storeupdate.aspx")
        b.Post("btnSubmit", "txtZipCode", "", "txtName", "st-x")
        Assert.Equal("Status: ZIP code cannot be empty.", b.Text("lblMessage"))
        b.Post("btnSubmit", "txtZipCode", "00601", "txtName", "")
        Assert.Equal("Status: Store name cannot be empty.", b.Text("lblMessage"))
        ' No store has this ID, so the submit reports a failed update and inserts nothing.
        b.Get("storeupdate.aspx?id=999999999")
        b.Post("btnSubmit", "txtZipCode", "00601", "txtName", "st-x")
        Assert.Equal("Status: Failed to update store.", b.Text("lblMessage"))
        Assert.Equal(0, CInt(Db.Scalar("SELECT COUNT(*) FROM STORE_TABLE WHERE NAME = 'st-x'")))
    End Sub

    <Fact>
    Public Sub StoreListSearchesEachFieldAndPagesByAdminMaxRecord()
        Db.Execute("INSERT INTO STORE_TABLE (NAME, ZIPCODE, CITY, STATE, COUNTRY, USERID) VALUES ('st-a', '00601', 'Adjuntas', 'PR', 'US', 1), " &
                   "('st-b', '00603', 'Aguadilla', 'PR', 'US', 1), ('st-c', 'K1A 0B1', 'Ottawa', 'ON', 'CA', 1), ('st-other', '00601', 'Adjuntas', 'PR', 'US', 2)")
        ' Saves user 1's page size, then sets it to 2, so three matches span two pages. The
        ' Finally block restores the saved value.
        Dim pageSize = Db.Scalar("SELECT ADMINMAXRECORD FROM CONFIGURATION_TABLE WHERE USERID = 1")
        Db.Execute("UPDATE CONFIGURATION_TABLE SET ADMINMAXRECORD = 2 WHERE USERID = 1")
        Try
            Dim b = SignedIn()
            b.Get("storemaintenance.aspx")
            b.Post("btnSearch", "txtName", "st-", "txtZipCode", "00603")
            Assert.Equal("st-b", Listed(b))
            ' Each search clears the field the previous one set, so the new field alone narrows
            ' the st- stores.
            b.Post("btnSearch", "txtZipCode", "", "txtCity", "Adjuntas")
            Assert.Equal("st-a", Listed(b))
            b.Post("btnSearch", "txtCity", "", "txtState", "ON")
            Assert.Equal("st-c", Listed(b))
            ' Country US keeps st-a and st-b; st-c is in CA.
            b.Post("btnSearch", "txtState", "", "ddlCountry", "US")
            Assert.Equal("st-a,st-b", Listed(b))

            ' An empty country matches all three stores, so the first page shows two.
            b.Post("btnSearch", "ddlCountry", "")
            Assert.Equal("st-a,st-b", Listed(b))
            b.Post("", "__EVENTTARGET", PageLink(b, "2"))
            Assert.Equal("st-c", Listed(b))
            ' A narrower search from page 2 shows its result from the first page.
            b.Post("btnSearch", "txtZipCode", "00603")
            Assert.Equal("st-b", Listed(b))
        Finally
            Db.Execute("UPDATE CONFIGURATION_TABLE SET ADMINMAXRECORD = ? WHERE USERID = 1", pageSize)
        End Try
    End Sub

    <Fact>
    Public Sub ImportAddsGoodRowsNamesBadOnesAndOverwriteReplacesTheStores()
        ' Builds a nineteen-field line, with the hidden flag as the 18th field and Preferred (1)
        ' last.
        Dim row = Function(name As String, hidden As String) "outlet,00601," & name & ",1 Main St,,Adjuntas,PR,US,555-1,,s@x.com,www.x.com,c1,,,,," & hidden & ",1"
        ' Finds the site's import directory four levels above the test binaries.
        Dim import = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "002_StoreLocatorAdminV2", "src", "import")
        ' Overwrite deletes all of user 1's stores: others' rows wait under user -1 meanwhile.
        Db.Execute("UPDATE STORE_TABLE SET USERID = -1 WHERE USERID = 1")
        Try
            Dim b = SignedIn()
            b.Get("live_import.aspx")
            ' Row 2 drops its first field, and row 3 has "x" as its hidden flag. Both are rejected
            ' and reported by their 1-based row numbers, so only rows 1 and 4 are stored, giving
            ' the count of 2.
            Dim file = String.Join(vbCrLf, row("st-one", "0"), row("st-short", "0").Substring("outlet,".Length), row("st-bad", "x"), row("st-two", "0"))
            b.Upload("btnImport", "txtFileName", "stores.txt", file)
            Assert.Equal("Status: Row 2,3 Failed to insert.", b.Text("lblMessage"))
            Assert.Equal(2, CInt(Db.Scalar("SELECT COUNT(*) FROM STORE_TABLE WHERE USERID = 1")))
            Assert.Equal(1, CInt(Db.Scalar("SELECT COUNT(*) FROM STORE_TABLE WHERE USERID = 1 AND NAME = 'st-two' AND CATEGORIES = 'outlet' AND ZIPCODE = '00601' " &
                                           "AND ADDRESS1 = '1 Main St' AND CITY = 'Adjuntas' AND COUNTRY = 'US' AND TELNO = '555-1' AND EMAIL = 's@x.com' AND CUSTOM1 = 'c1' AND HIDDEN = 0 AND PREFERRED = 1")))

            ' The overwrite mode replaces all of user 1's stores, leaving st-three alone.
            b.Upload("btnImport", "txtFileName", "stores.txt", row("st-three", "0") & vbCrLf, "ImportMode", "rdoOverwrite")
            Assert.Equal("Status: Upload completed.", b.Text("lblMessage"))
            Assert.Equal("st-three", Db.Scalar("SELECT GROUP_CONCAT(NAME) FROM STORE_TABLE WHERE USERID = 1"))

            ' Moves the import directory away so the upload fails with its message. The inner
            ' Finally moves it back.
            IO.Directory.Move(import, import & ".off")
            Try
                b.Upload("btnImport", "txtFileName", "stores.txt", row("st-four", "0"))
                Assert.Equal("Import directory not found.", b.Text("lblMessage"))
            Finally
                IO.Directory.Move(import & ".off", import)
            End Try
        Finally
            Db.Execute("DELETE FROM STORE_TABLE WHERE USERID = 1")
            Db.Execute("UPDATE STORE_TABLE SET USERID = 1 WHERE USERID = -1")
        End Try
    End Sub

    <Fact>
    Public Sub ZipCodeUploadReplacesTheCoordinatesOfTheDistances()
        ' Snapshots every ZIP's coordinates so the Finally block can restore the table.
        Dim codes = Db.Run(False, "SELECT ZIP_CODE, LATITUDE, LONGITUDE FROM EVTADORPREMIUM", {},
            Function(c)
                Dim list As New List(Of Object())
                Using r = c.ExecuteReader()
                    While r.Read()
                        list.Add({r.GetString(0), r.GetDouble(1), r.GetDouble(2)})
                    End While
                End Using
                Return list
            End Function)
        ' Singleline lets .*? cross newlines, and the lazy match takes the first DISTANCE after
        ' st-zip.
        Dim distance = Function() Regex.Match(New Browser().Get("WebForm1.aspx"), "<NAME>st-zip</NAME>.*?<DISTANCE>([^<]*)<", RegexOptions.Singleline).Groups(1).Value
        Db.Execute("INSERT INTO STORE_TABLE (NAME, ZIPCODE, USERID) VALUES ('st-zip', '00603', 1)")
        Try
            ' Before the upload, 00603 lies some distance from 00601, so the reported distance
            ' starts with a nonzero digit.
            Assert.Matches("^[1-9]", distance())
            ' The new file puts 00603 where 00601 lies.
            Dim at00601 = codes.First(Function(c) c(0).Equals("00601"))
            ' The "R" format writes each double so it parses back exactly. The other ZIPs keep
            ' their coordinates, and 00603 gets exactly those of 00601, so its distance becomes 0.
            Dim file = String.Join("", codes.Select(Function(c) String.Format(CultureInfo.InvariantCulture, "{0},{1:R},{2:R}" & vbCrLf,
                                                                               c(0), If(c(0).Equals("00603"), at00601, c)(1), If(c(0).Equals("00603"), at00601, c)(2))))
            Dim b = SignedIn()
            b.Get("DatabaseUpload.aspx")
            b.Upload("btnUpload", "txtFileName", "zip.csv", file)
            Assert.Equal("Status: Upload completed.", b.Text("lblMessage"))
            ' The row count is unchanged, which shows that the upload replaced the rows rather
            ' than appending to them.
            Assert.Equal(codes.Count, CInt(Db.Scalar("SELECT COUNT(*) FROM EVTADORPREMIUM")))
            Assert.Equal("0", distance())

            ' A file that cannot be saved leaves the ZIP codes as they were.
            Dim import = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "002_StoreLocatorAdminV2", "src", "import")
            IO.Directory.Move(import, import & ".off")
            Try
                b.Upload("btnUpload", "txtFileName", "zip.csv", file)
            Finally
                IO.Directory.Move(import & ".off", import)
            End Try
            ' With the directory gone, the message stays empty and the ZIP table keeps its rows.
            Assert.Equal("", b.Text("lblMessage"))
            Assert.Equal(codes.Count, CInt(Db.Scalar("SELECT COUNT(*) FROM EVTADORPREMIUM")))
        Finally
            ' Restores the snapshot even when an assertion above fails.
            Db.Execute("DELETE FROM EVTADORPREMIUM")
            For Each c In codes
                Db.Execute("INSERT INTO EVTADORPREMIUM (ZIP_CODE, LATITUDE, LONGITUDE) VALUES (?, ?, ?)", c)
            Next
        End Try
    End Sub
End Class
