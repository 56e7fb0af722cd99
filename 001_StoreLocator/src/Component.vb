' Finds stores near a ZIP code, or stores matching a state and city, and returns the result as a
' DataSet written to XML with its schema. The store list comes from Access, SQL Server, MySQL or
' an XML file, as chosen by the StrConnType setting. The ZIP search looks up coordinates for the
' customer's code and every store's code in a separate EVTADORPREMIUM table and computes
' great-circle distances. It then sorts preferred stores first and then by distance, and applies
' the radius, trial-mode and row-count limits in that order. Query values pass through
' AddParameter into an ArrayList whose order must match the placeholders; ExecuteDataSet binds
' them by position for ODBC or by @pN name for SQL Server.
Imports System.Configuration
Imports System.Collections
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Xml
Imports System.Globalization

''' <summary>
''' The private constructor and the Shared members mean the class is never instantiated, and every
''' caller shares the settings read once from appSettings below.
''' </summary>
Public NotInheritable Class Component

    ''' <summary>
    ''' Filled by getStoreZIPCode, one element per STORE element in the XML file, and reordered in
    ''' place by SortByDistance.
    ''' </summary>
    Private Shared arrStoreLocator() As StoreLocatorData
    Private Shared strConnAccessZip As String = ConfigurationSettings.AppSettings("strConnEvtaDorAccess")
    Private Shared strConnMsSqlZip As String = ConfigurationSettings.AppSettings("strConnEvtaDorMsSQL")
    Private Shared strConnMySqlZip As String = ConfigurationSettings.AppSettings("strConnEvtaDorMySQL")
    Private Shared strConnAccess As String = ConfigurationSettings.AppSettings("StrConnStoreLocatorAccess")
    Private Shared strConnMsSql As String = ConfigurationSettings.AppSettings("StrConnStoreLocatorMsSQL")
    Private Shared strConnMySql As String = ConfigurationSettings.AppSettings("StrConnStoreLocatorMySQL")
    ''' <summary>
    ''' Chooses the back end for every query, compared case-insensitively against "mysql", "access",
    ''' "xml" and "mssql"; any other value leaves ExecuteDataSet returning a DataSet with no tables.
    ''' </summary>
    Private Shared strConnType As String = ConfigurationSettings.AppSettings("StrConnType")
    ''' <summary>
    ''' In xml mode the store file path is the application base directory joined to the Access store
    ''' setting, so that setting must hold a relative file path there.
    ''' </summary>
    Private Shared strConnXML As String = System.AppDomain.CurrentDomain.BaseDirectory & ConfigurationSettings.AppSettings("StrConnStoreLocatorAccess")
    ''' <summary>
    ''' CheckRegistrationKey may overwrite this with a base-directory path the first time it
    ''' resolves the file, and later calls reuse that resolved path.
    ''' </summary>
    Private Shared strLicenseKey As String = ConfigurationSettings.AppSettings("StrLicenseKey")

    Private Sub New()
    End Sub

    Public Shared Function GetStoreLocator(ByVal zipCode As String) As String
        Return GetStoreLocator(zipCode, 0, 0, "", 1)
    End Function

    Public Shared Function GetStoreLocator(ByVal zipCode As String, ByVal number As Integer) As String
        Return GetStoreLocator(zipCode, number, 0, "", 1)
    End Function

    Public Shared Function GetStoreLocator(ByVal zipCode As String, ByVal number As Integer, ByVal radius As Integer) As String
        Return GetStoreLocator(zipCode, number, radius, "", 1)
    End Function

    ''' <summary>
    ''' Zero means "no filter" for number and radius, and userid 0 drops the user condition; the
    ''' shorter overloads pass userid 1, so they search only user 1's stores. An empty zipCode, or a
    ''' store query returning no rows, yields an empty string.
    ''' </summary>
    Public Shared Function GetStoreLocator(ByVal zipCode As String, ByVal number As Integer, ByVal radius As Integer, ByVal categories As String, ByVal userid As Integer) As String

        Dim ds, dsZipCode As New DataSet
        Dim iRow As Integer
        Dim fLatCust As Single
        Dim fLonCust As Single
        Dim fLatDistance As Single
        Dim fLonDistance As Single
        Dim strStoreZipCode As String = ""
        Dim strSQL As String = ""
        Dim strMeasurement As String = ""
        Dim strDataToReturn As String = ""
        Dim arrValues As New ArrayList
        Dim arrZipValues As New ArrayList

        Const MAX_ROW As Integer = 10

        Try
            If zipCode = "" Then Exit Try

            ' Upper-casing before Format lets the later exact ZIP_CODE comparisons match table
            ' values, e.g. "abc123" becomes "ABC 123".
            zipCode = zipCode.ToUpper()
            zipCode = Format(zipCode)
            strSQL = " SELECT * FROM STORE_TABLE WHERE HIDDEN = 0 "

            If userid <> 0 Then
                strSQL &= " AND USERID =" & userid
            End If

            If categories <> "" Then
                ' Numeric category items stay inline as literals and the rest become placeholders,
                ' so arrValues must be passed unchanged to the query that runs this SQL.
                strSQL &= " AND CATEGORIES IN (" & CategoryParameters(categories, arrValues) & ") "
            End If

            'get all zipcode in the database
            If strConnType.ToLower = "mysql" Then
                ' MySQL builds its adapter inline, so the store table is named STORE here, while
                ' the other branches produce a default table name; the code reads Tables(0) in
                ' every case, so the name does not matter.
                Dim objConn As New OdbcConnection(strConnMySql)
                Try
                    objConn.Open()
                    Dim objODBC As New OdbcDataAdapter(strSQL, objConn)
                    For Each objValue As Object In arrValues
                        objODBC.SelectCommand.Parameters.AddWithValue("?", objValue)
                    Next
                    objODBC.Fill(ds, "STORE")
                Finally
                    objConn.Close()
                End Try

            ElseIf (strConnType.ToLower = "access") Then
                ds = ExecuteDataSet(strSQL, strConnAccess, arrValues)
            ElseIf (strConnType.ToLower = "xml") Then
                ' xml mode ignores strSQL, so the HIDDEN, userid and category filters do not apply
                ' to the file's rows.
                ds.ReadXml(strConnXML)
            ElseIf (strConnType.ToLower = "mssql") Then
                ds = ExecuteDataSet(strSQL, strConnMsSql, arrValues)
            End If

            'contruct evtadorpremium where condition

            If ds.Tables(0).Rows.Count > 0 Then
                ' The added column starts out null and is filled below with either a distance or
                ' the 9999 sentinel that marks "no coordinates".
                ds.Tables(0).Columns.Add(New DataColumn("DISTANCE", Type.GetType("System.Double")))

                For iRow = 0 To ds.Tables(0).Rows.Count - 1
                    ' Each store ZIP becomes its own placeholder with a trailing comma; the
                    ' customer's code appended at 114 closes the list, so the IN clause never ends
                    ' in a comma.
                    strStoreZipCode &= AddParameter(arrZipValues, Format(ds.Tables(0).Rows(iRow)("ZIPCODE"))) & ","
                Next
            End If

            'get evtadorpremium value
            If strStoreZipCode <> "" Then
                Try
                    ' When the configuration query fails, including in xml mode where
                    ' getMeasurement runs no query and reading row 0 throws, distances fall back
                    ' to miles.
                    strMeasurement = getMeasurement()
                Catch ex As Exception
                    strMeasurement = "Miles"
                End Try

                zipCode = zipCode.Trim()

                strStoreZipCode &= AddParameter(arrZipValues, zipCode)

                strSQL = " SELECT ZIP_CODE, LATITUDE, LONGITUDE FROM EVTADORPREMIUM "
                strSQL &= " WHERE ZIP_CODE IN (" & strStoreZipCode & ")"
                ' GROUP BY collapses duplicate ZIP rows, which arise when several stores share a
                ' code or a store shares the customer's code.
                strSQL &= " GROUP BY ZIP_CODE, LATITUDE, LONGITUDE "

                ' xml mode takes its coordinates from the Access ZIP code database, as its store file
                ' path comes from the Access store setting.
                If strConnType.ToLower = "access" Or strConnType.ToLower = "xml" Then
                    dsZipCode = ExecuteDataSet(strSQL, strConnAccessZip, arrZipValues)
                ElseIf (strConnType.ToLower = "mssql") Then
                    dsZipCode = ExecuteDataSet(strSQL, strConnMsSqlZip, arrZipValues)
                ElseIf (strConnType.ToLower = "mysql") Then
                    dsZipCode = ExecuteDataSet(strSQL, strConnMySqlZip, arrZipValues)
                End If

                ' Apostrophes are doubled because DataTable.Select parses the filter as an
                ' expression with single-quoted string literals.
                Dim arrZipCode() As DataRow = dsZipCode.Tables(0).Select("ZIP_CODE ='" & zipCode.Replace("'", "''") & "'")
                If arrZipCode.Length > 0 Then
                    fLatCust = CType(arrZipCode(0)("LATITUDE"), Single)
                    fLonCust = CType(arrZipCode(0)("LONGITUDE"), Single)
                End If

                ' Zero is treated as "coordinates unknown", so both values must be non-zero;
                ' otherwise every store gets the 9999 sentinel and the sort then orders only by
                ' PREFERRED.
                If (Not fLatCust = 0) And (Not fLonCust = 0) Then

                    For iRow = 0 To ds.Tables(0).Rows.Count - 1
                        ' The store ZIP is re-formatted the same way it was when bound to the
                        ' query, so that "ABC123" in the store table still matches "ABC 123" in
                        ' the coordinate table.
                        Dim rowFound() As DataRow = dsZipCode.Tables(0).Select("ZIP_CODE ='" & Format(Convert.ToString(ds.Tables(0).Rows(iRow)("ZIPCODE"))).Replace("'", "''") & "'")
                        If rowFound.Length > 0 Then
                            If rowFound(0)("LATITUDE") <> 0 And rowFound(0)("LONGITUDE") <> 0 Then
                                fLatDistance = rowFound(0)("LATITUDE")
                                fLonDistance = rowFound(0)("LONGITUDE")
                                ds.Tables(0).Rows(iRow)("DISTANCE") = Math.Round(LocDistance(fLatCust, fLonCust, fLatDistance, fLonDistance, strMeasurement), 2)
                                Dim LocDist As Double = LocDistance(fLatCust, fLonCust, fLatDistance, fLonDistance, strMeasurement)
                                ' Acos returns NaN when rounding pushes the cosine just past 1,
                                ' which can happen for identical or near-identical points; those
                                ' stores are treated as distance 0.
                                If Double.IsNaN(LocDist) Then
                                    LocDist = 0
                                End If
                                ds.Tables(0).Rows(iRow)("DISTANCE") = Math.Round(LocDist, 2)

                            Else
                                ' Stores whose ZIP has zero coordinates, or is absent from the
                                ' coordinate table, sort after all real distances and are dropped
                                ' by any radius below 9999.
                                ds.Tables(0).Rows(iRow)("DISTANCE") = 9999
                            End If
                        Else
                            ds.Tables(0).Rows(iRow)("DISTANCE") = 9999
                        End If
                    Next
                Else
                    For iRow = 0 To ds.Tables(0).Rows.Count - 1
                        ds.Tables(0).Rows(iRow)("DISTANCE") = 9999
                    Next
                End If

                ' Preferred stores come first regardless of distance; within each group the
                ' nearest come first, and the later filters keep this order.
                ds = SortData(ds, "PREFERRED DESC, DISTANCE")

                If radius <> 0 Then
                    ds = FilterRadius(ds, radius)
                End If

                'filter data if user not register yet
                If CheckRegistrationKey() = False Then
                    ' The masking runs after the radius filter and before the row limit. For
                    ' example, 25 rows leave rows 10 to 24 with the trial text; with number 5 only
                    ' rows 0 to 4 survive, so none of the returned names is masked.
                    If ds.Tables(0).Rows.Count > MAX_ROW Then
                        For iRow = MAX_ROW To ds.Tables(0).Rows.Count - 1
                            ds.Tables(0).Rows(iRow)("NAME") = "Sorry, this field has been disabled in the trial version. Please register."
                        Next
                    End If
                End If

                If number <> 0 Then
                    ds = FilterRecord(ds, number)
                End If

                Dim objMemStream As MemoryStream = New MemoryStream()
                ' WriteSchema embeds the schema, including the DISTANCE column's Double type, so a
                ' reader can reload typed columns from the returned string.
                ds.WriteXml(objMemStream, XmlWriteMode.WriteSchema)
                objMemStream.Position = 0
                Dim objStreamReader As StreamReader = New StreamReader(objMemStream)
                strDataToReturn = objStreamReader.ReadToEnd()
                objStreamReader.Close()
                objMemStream.Close()

                Return strDataToReturn
            End If

        Catch ex As Exception
            Throw
        Finally
            dsZipCode.Dispose()
            ds.Dispose()
            iRow = Nothing
            strStoreZipCode = Nothing
            strSQL = Nothing
            fLatCust = Nothing
            fLatDistance = Nothing
            fLonCust = Nothing
            fLonDistance = Nothing
        End Try

        Return strDataToReturn
    End Function

    ''' <summary>
    ''' Trims, then splits any six-character code into two groups of three, e.g. "ABC123" becomes
    ''' "ABC 123"; codes of any other length, such as "12345", are returned trimmed but unchanged.
    ''' </summary>
    Private Shared Function Format(ByVal strZIPCode As String) As String

        If strZIPCode <> "" Then
            strZIPCode = strZIPCode.Trim()
        End If

        If strZIPCode.Length = 6 Then
            Return strZIPCode.Substring(0, 3) & " " & strZIPCode.Substring(3, 3)
        Else
            Return strZIPCode
        End If
    End Function

    ''' <summary>
    ''' Builds a literal IN list rather than parameters. Items wrapped in single quotes are
    ''' unwrapped, un-doubled and re-doubled, so "'a''b'" stays "'a''b'". Integers stay bare, and
    ''' any other item is quoted with its apostrophes doubled, so red becomes 'red'.
    ''' </summary>
    Private Shared Function SafeCategories(ByVal categories As String) As String
        Dim arrItem() As String = categories.Split(","c)
        Dim lngValue As Long

        For iItem As Integer = 0 To arrItem.Length - 1
            Dim strItem As String = arrItem(iItem).Trim()
            If strItem.Length >= 2 AndAlso strItem.StartsWith("'") AndAlso strItem.EndsWith("'") Then
                strItem = "'" & strItem.Substring(1, strItem.Length - 2).Replace("''", "'").Replace("'", "''") & "'"
            ElseIf Not Long.TryParse(strItem, NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, lngValue) Then
                strItem = "'" & strItem.Replace("'", "''") & "'"
            End If
            arrItem(iItem) = strItem
        Next

        Return String.Join(",", arrItem)
    End Function

    Private Shared Function CategoryParameters(ByVal categories As String, ByVal arrValues As ArrayList) As String
        Dim arrItem() As String = categories.Split(","c)
        Dim lngValue As Long

        For iItem As Integer = 0 To arrItem.Length - 1
            Dim strItem As String = arrItem(iItem).Trim()
            If strItem.Length >= 2 AndAlso strItem.StartsWith("'") AndAlso strItem.EndsWith("'") Then
                strItem = AddParameter(arrValues, strItem.Substring(1, strItem.Length - 2).Replace("''", "'"))
            ElseIf Not Long.TryParse(strItem, NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, lngValue) Then
                strItem = AddParameter(arrValues, strItem)
            End If
            arrItem(iItem) = strItem
        Next

        Return String.Join(",", arrItem)
    End Function

    Private Shared Function AddParameter(ByVal arrValues As ArrayList, ByVal value As Object) As String
        arrValues.Add(value)
        If strConnType.ToLower = "mssql" Then
            Return "@p" & (arrValues.Count - 1).ToString(CultureInfo.InvariantCulture)
        End If
        Return "?"
    End Function

    Public Shared Function GetStoreLocator(ByVal strState As String, ByVal strCity As String) As String
        Return GetStoreLocator(strState, strCity, 0, "", 1)
    End Function

    Public Shared Function GetStoreLocator(ByVal strState As String, ByVal strCity As String, ByVal number As Integer) As String
        Return GetStoreLocator(strState, strCity, number, "", 1)
    End Function

    ''' <summary>
    ''' Matches state and city as substrings. Every returned row gets DISTANCE 9999 with no sorting,
    ''' radius or trial masking, and empty inputs for both state and city return an empty string.
    ''' </summary>
    Public Shared Function GetStoreLocator(ByVal strState As String, ByVal strCity As String, ByVal number As Integer, ByVal categories As String, ByVal userid As Integer) As String

        Dim ds As New DataSet
        Dim dsZipCode As New DataSet
        Dim iRow As Integer
        Dim strStoreZipCode As String = ""
        Dim strSQL As String = ""
        Dim strDataToReturn As String = ""
        Dim arrValues As New ArrayList

        Try

            If strState = "" And strCity = "" Then Exit Try

            ' As in the ZIP code search, only stores with HIDDEN = 0 are read.
            strSQL = "SELECT * FROM STORE_TABLE"
            strSQL &= " WHERE HIDDEN = 0 "

            If strState <> "" Then
                ' The wildcards go into the bound value rather than the SQL text, so "%" or "_"
                ' typed by the caller still act as LIKE wildcards.
                strSQL &= " AND STATE LIKE " & AddParameter(arrValues, "%" & strState & "%")
            End If

            If strCity <> "" Then
                strSQL &= " AND CITY LIKE " & AddParameter(arrValues, "%" & strCity & "%")
            End If

            If userid <> 0 Then
                strSQL &= " AND USERID =" & userid
            End If

            If categories <> "" Then
                ' State and city values are already in arrValues, so category placeholders
                ' continue the numbering; with both set, the first category string becomes @p2 on
                ' SQL Server.
                strSQL &= " AND CATEGORIES IN (" & CategoryParameters(categories, arrValues) & ") "
            End If

            If (strConnType.ToLower = "access") Then
                ds = ExecuteDataSet(strSQL, strConnAccess, arrValues)
            ElseIf (strConnType.ToLower = "mssql") Then
                ds = ExecuteDataSet(strSQL, strConnMsSql, arrValues)
            ElseIf (strConnType.ToLower = "mysql") Then
                ds = ExecuteDataSet(strSQL, strConnMySql, arrValues)
            ElseIf strConnType.ToLower = "xml" Then
                ds.ReadXml(strConnXML)
            End If

            If ds.Tables(0).Rows.Count > 0 Then

                ds.Tables(0).Columns.Add(New DataColumn("DISTANCE", Type.GetType("System.Double")))

                For iRow = 0 To ds.Tables(0).Rows.Count - 1
                    ds.Tables(0).Rows(iRow)("DISTANCE") = 9999
                Next

                If number <> 0 Then
                    ' With no distance ordering, the first rows kept are those in the order the
                    ' back end returned them.
                    ds = FilterRecord(ds, number)
                End If

                Dim objMemStream As MemoryStream = New MemoryStream()
                ds.WriteXml(objMemStream, XmlWriteMode.WriteSchema)
                objMemStream.Position = 0
                Dim objStreamReader As StreamReader = New StreamReader(objMemStream)
                strDataToReturn = objStreamReader.ReadToEnd()
                objStreamReader.Close()
                objMemStream.Close()

                Return strDataToReturn
            End If


        Catch ex As Exception
            Throw
        Finally
            dsZipCode.Dispose()
            ds.Dispose()
            iRow = Nothing
            strStoreZipCode = Nothing
            strSQL = Nothing
        End Try

        Return strDataToReturn
    End Function

    ''' <summary>
    ''' Clone copies the schema, including the added DISTANCE column, without rows; Select(Nothing,
    ''' sort) returns every row in sort order, and ImportRow copies each one with its values.
    ''' </summary>
    Private Shared Function SortData(ByVal ds As DataSet, ByVal strSort As String) As DataSet
        Dim dsSort As DataSet = ds.Clone()
        Dim arrData() As DataRow = ds.Tables(0).Select(Nothing, strSort)

        Try
            Dim sTempRow As DataRow
            For Each sTempRow In arrData
                dsSort.Tables(0).ImportRow(sTempRow)
            Next
            Return dsSort

        Catch ex As Exception
            Throw
        Finally
            dsSort.Dispose()
            arrData = Nothing
        End Try

    End Function

    Private Shared Function FilterRadius(ByVal ds As DataSet, ByVal dblRadius As Double) As DataSet
        Dim dsFilter As DataSet = ds.Clone()
        ' The sentinel value 9999 passes only when the radius is at least 9999. Rows are copied in
        ' their sorted order: Select with a filter alone orders them by the filtered column on Mono.
        Dim arrData() As DataRow = ds.Tables(0).Select()

        Try
            Dim sTempRow As DataRow
            For Each sTempRow In arrData
                ' Rows exactly at the radius are kept, e.g. radius 5 keeps a store at 5.00.
                If sTempRow("DISTANCE") <= dblRadius Then dsFilter.Tables(0).ImportRow(sTempRow)
            Next
            Return dsFilter

        Catch ex As Exception
            Throw
        Finally
            dsFilter.Dispose()
            arrData = Nothing
        End Try


    End Function

    ''' <summary>
    ''' Keeps the first intNumber rows in their current order. The count is checked after each copy,
    ''' so any value below 1 still keeps one row; for example, -3 stops after the first row.
    ''' </summary>
    Private Shared Function FilterRecord(ByVal ds As DataSet, ByVal intNumber As Int32) As DataSet
        Dim dsFilter As DataSet = ds.Clone()
        Dim intCount As Integer
        Dim arrData() As DataRow = ds.Tables(0).Select()

        Try
            Dim sTempRow As DataRow
            For Each sTempRow In arrData
                dsFilter.Tables(0).ImportRow(sTempRow)
                intCount += 1
                If intCount >= intNumber Then
                    Exit For
                End If
            Next

            Return dsFilter

        Catch ex As Exception
            Throw
        Finally
            dsFilter.Dispose()
            arrData = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the unrounded distance as text in the configured unit. Otherwise it returns
    ''' "&lt;code&gt; Not Found" when that code's latitude and longitude are both zero or absent,
    ''' and "Not Found" when fewer than two rows come back. Passing the same code twice returns one
    ''' row, so that call also gives "Not Found".
    ''' </summary>
    Public Shared Function DistanceBetweenZipCode(ByVal zipCode1 As String, ByVal zipCode2 As String) As String

        Dim ds As New DataSet
        Dim i As Integer
        Dim strSQL As String = ""
        Dim strSQLWhere As String = ""
        Dim strMeasurement As String = ""
        Dim lat1, lat2, lon1, lon2 As Single
        Dim arrValues As New ArrayList

        Try
            If (zipCode1 <> "" And zipCode2 <> "") Then
                strSQLWhere = AddParameter(arrValues, zipCode1.Trim.ToUpper) & "," & AddParameter(arrValues, zipCode2.Trim.ToUpper)
            End If

            'execute main sql string
            If strSQLWhere <> "" Then

                Try
                    strMeasurement = getMeasurement()
                Catch ex As Exception
                    strMeasurement = "Miles"
                End Try


                strSQL = " SELECT ZIP_CODE, LATITUDE, LONGITUDE FROM EVTADORPREMIUM "

                strSQL &= " WHERE ZIP_CODE IN (" & strSQLWhere & ")"

                If strConnType.ToLower = "access" Or strConnType.ToLower = "xml" Then
                    ds = ExecuteDataSet(strSQL, strConnAccessZip, arrValues)
                ElseIf strConnType.ToLower = "mssql" Then
                    ds = ExecuteDataSet(strSQL, strConnMsSqlZip, arrValues)
                ElseIf strConnType.ToLower = "mysql" Then
                    ds = ExecuteDataSet(strSQL, strConnMySqlZip, arrValues)
                End If

                'change default locale from env to protfolio website
                ds.Locale = CultureInfo.CurrentCulture
                ' The DataTable locale governs string comparison in Select and sorting; setting it
                ' here matches the locale that ExecuteDataSet already applies.
                ds.Tables(0).Locale = CultureInfo.CurrentCulture

                If ds.Tables(0).Rows.Count > 1 Then
                    For i = 0 To ds.Tables(0).Rows.Count - 1
                        ' Compared against the trimmed, upper-cased input, so a table value stored
                        ' with different spacing or case is left unmatched and stays at zero.
                        If ds.Tables(0).Rows(i)("ZIP_CODE") = zipCode1.Trim.ToUpper Then
                            lat1 = ds.Tables(0).Rows(i)("LATITUDE")
                            lon1 = ds.Tables(0).Rows(i)("LONGITUDE")
                        End If
                        If ds.Tables(0).Rows(i)("ZIP_CODE") = zipCode2.Trim.ToUpper Then
                            lat2 = ds.Tables(0).Rows(i)("LATITUDE")
                            lon2 = ds.Tables(0).Rows(i)("LONGITUDE")
                        End If
                    Next

                    If lat1 = 0 And lon1 = 0 Then
                        Return zipCode1 & " Not Found"
                    ElseIf lat2 = 0 And lon2 = 0 Then
                        Return zipCode2 & " Not Found"
                    ElseIf lat1 <> 0 And lon1 <> 0 And lat2 <> 0 And lon2 <> 0 Then
                        ' CType to String formats the Double with the current culture, so the
                        ' decimal separator depends on the server's locale.
                        Return CType(LocDistance(lat1, lon1, lat2, lon2, strMeasurement), String)
                    End If
                End If

            End If

        Catch ex As Exception
            Throw
        Finally
            i = Nothing
            lat1 = Nothing
            lon1 = Nothing
            lat2 = Nothing
            lon2 = Nothing
            ds.Dispose()
            strSQL = Nothing
            strSQLWhere = Nothing
        End Try

        Return "Not Found"

    End Function

    Private Shared Function ExecuteDataSet(ByVal strSQL As String, ByVal strConn As String) As DataSet
        Return ExecuteDataSet(strSQL, strConn, New ArrayList)
    End Function

    ''' <summary>
    ''' Both branches close the connection before Fill, which opens a closed connection itself and
    ''' closes it again afterwards. The locale is set before Fill so the new table inherits it, and
    ''' again on the table afterwards.
    ''' </summary>
    Private Shared Function ExecuteDataSet(ByVal strSQL As String, ByVal strConn As String, ByVal arrValues As ArrayList) As DataSet
        Dim ds As New DataSet

        ' Access and MySQL both go through ODBC, which binds parameters by position. The ? name
        ' given to AddWithValue is not used for matching. xml mode reads its ZIP codes from Access.
        If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Or strConnType.ToLower = "xml" Then
            Dim cnn As OdbcConnection
            Dim cmd As OdbcDataAdapter
            Try
                cnn = New OdbcConnection(strConn)
                cmd = New OdbcDataAdapter(strSQL, cnn)
                For Each objValue As Object In arrValues
                    cmd.SelectCommand.Parameters.AddWithValue("?", objValue)
                Next
                cnn.Close()

                'change default locale from env to protfolio website
                ds.Locale = CultureInfo.CurrentCulture
                cmd.Fill(ds)
                ds.Tables(0).Locale = CultureInfo.CurrentCulture
                Return ds
            Catch ex As Exception
                Throw
            Finally
                ds.Dispose()
                cnn = Nothing
                cmd = Nothing
            End Try

        End If

        If strConnType.ToLower = "mssql" Then
            Dim cnn As SqlConnection
            Dim cmd As SqlDataAdapter
            Try
                cnn = New SqlConnection(strConn)
                cmd = New SqlDataAdapter(strSQL, cnn)
                For iValue As Integer = 0 To arrValues.Count - 1
                    ' Names @p0, @p1 and so on in list order, matching the text AddParameter
                    ' produced when the list was filled.
                    cmd.SelectCommand.Parameters.AddWithValue("@p" & iValue.ToString(CultureInfo.InvariantCulture), arrValues(iValue))
                Next
                cnn.Close()

                ds = New DataSet
                'change default locale from env to protfolio website
                ds.Locale = CultureInfo.CurrentCulture
                cmd.Fill(ds)
                ds.Tables(0).Locale = CultureInfo.CurrentCulture

                Return ds
            Catch ex As Exception
                Throw
            Finally
                ds.Dispose()
                cnn = Nothing
                cmd = Nothing
            End Try
        End If

        Return ds
    End Function

    ''' <summary>
    ''' The ordering is whatever StoreLocatorComparer defines; the array must already be filled by
    ''' getStoreZIPCode, or Array.Sort receives Nothing.
    ''' </summary>
    Private Shared Sub SortByDistance()
        Dim comparer As IComparer = New StoreLocatorComparer()
        Array.Sort(arrStoreLocator, comparer)
    End Sub

    '---------------------------------------------------------
    ' :::    This routine calculates the distance between two points (given the     :::
    ' :::    latitude/longitude of those points). It is being used to calculate     :::
    ' :::    the distance between two ZIP Codes.                                    :::
    ' :::                                                                            :::
    ' :::    Definitions:                                                            :::
    ' :::      South latitudes are negative, east longitudes are positive            :::
    ' :::                                                                            :::
    ' :::    Passed variables:                                                       :::
    ' :::      lat1, lon1 = Latitude and Longitude of point 1 (in decimal degrees)   :::
    ' :::      lat2, lon2 = Latitude and Longitude of point 2 (in decimal degrees)   :::
    ' :::      unit = "kilometers" for kilometers, anything else gives miles         :::

    Private Shared Function LocDistance(ByVal lat1 As Single, _
                                        ByVal lon1 As Single, _
                                        ByVal lat2 As Single, _
                                        ByVal lon2 As Single, _
                                        ByVal unit As String) As Double


        ' Spherical law of cosines: the Acos of the dot product gives the central angle. Converted
        ' to degrees, each degree of arc counts as 60 nautical miles times 1.1515, about 69.09
        ' statute miles. Two points one degree of latitude apart on one meridian give 69.09 miles,
        ' or 111.19 km.
        Dim theta As Double = lon1 - lon2
        Dim dist As Double = Math.Sin(deg2rad(lat1)) * Math.Sin(deg2rad(lat2)) + Math.Cos(deg2rad(lat1)) * Math.Cos(deg2rad(lat2)) * Math.Cos(deg2rad(theta))
        dist = Math.Acos(dist)
        dist = dist / Math.PI * 180.0
        dist = dist * 60 * 1.1515

        ' The comparison is exact and case-sensitive, so "Kilometers" or "km" from
        ' CONFIGURATION_TABLE yield miles.
        If unit = "kilometers" Then
            dist = dist * 1.609344
        End If


        Return dist

    End Function

    Private Shared Function getMeasurement() As String
        Dim ds As New DataSet
        Dim strSQL As String = " SELECT MEASUREMENT FROM CONFIGURATION_TABLE "

        If strConnType.ToLower = "access" Then
            ds = ExecuteDataSet(strSQL, strConnAccess)
        ElseIf strConnType.ToLower = "mssql" Then
            ds = ExecuteDataSet(strSQL, strConnMsSql)
        ElseIf strConnType.ToLower = "mysql" Then
            ds = ExecuteDataSet(strSQL, strConnMySql)
        End If

        ' Takes the first row's value; an empty table, or a DataSet with no tables as in xml mode,
        ' throws here, and callers catch that and use miles.
        Return ds.Tables(0).Rows(0)("MEASUREMENT")
    End Function

    '  This function converts decimal degrees to radians
    Private Shared Function deg2rad(ByVal deg As Double) As Double
        Return (deg * Math.PI / 180.0)
    End Function

    ''' <summary>
    ''' Streams the XML file. Each STORE element adds one array slot holding its position, the text
    ''' of its ZIPCODE child, and a pipe-joined "NAME|value|NAME|value" string of its child
    ''' elements.
    ''' </summary>
    Private Shared Sub getStoreZIPCode()

        Dim xmlReader As New XmlTextReader(strConnXML)
        Dim boolZIPCode As Boolean = False
        Dim intRow As Integer = 0
        Dim strZIPCode As String = ""
        Dim strRow As String = ""

        While xmlReader.Read()
            If xmlReader.NodeType = XmlNodeType.Element Then
                If xmlReader.Name = "STORE" Then
                    intRow += 1
                    strRow = ""
                End If

                If xmlReader.Name = "ZIPCODE" Then
                    boolZIPCode = True
                End If

                If xmlReader.Name <> "STORE" And xmlReader.Name <> "STORELOCATOR" Then
                    ' Child names and their text alternate in strRow; an empty element adds only
                    ' its name, so the pairs can shift.
                    strRow &= xmlReader.Name & "|"
                End If

            ElseIf xmlReader.NodeType = XmlNodeType.Text Or xmlReader.NodeType = XmlNodeType.CDATA Then
                If boolZIPCode Then
                    strZIPCode = xmlReader.Value
                    boolZIPCode = False
                End If
                strRow &= xmlReader.Value & "|"
            ElseIf xmlReader.NodeType = XmlNodeType.EndElement Then
                If xmlReader.Name = "STORE" Then
                    ReDim Preserve arrStoreLocator(intRow - 1)
                    ' ReDim Preserve grows the array by one slot per store, and Substring removes
                    ' the trailing pipe left by the last value.
                    arrStoreLocator(intRow - 1) = New StoreLocatorData(intRow, strZIPCode, strRow.Substring(0, strRow.Length - 1), -1)
                End If
            ElseIf xmlReader.NodeType = XmlNodeType.Whitespace Then
                If xmlReader.Name = "STORE" Then
                    strRow &= "-|"
                End If
            End If
        End While
        xmlReader.Close()
        xmlReader = Nothing
        boolZIPCode = Nothing
        intRow = Nothing
        strZIPCode = Nothing
        strRow = Nothing
    End Sub

    ''' <summary>
    ''' The file must hold two or three lines, with the last line equal to GenerateKey of the
    ''' earlier lines joined. Semicolons inside a line become spaces so they cannot add fields, and
    ''' a trailing empty line counts as a field. A missing setting, an unreadable file or any
    ''' exception gives False.
    ''' </summary>
    Private Shared Function CheckRegistrationKey() As Boolean

        Dim objStream As StreamReader
        Dim arrKey() As String
        Dim strKey As String = ""
        Dim strLine As String
        Try
            'get xmlfilelicensekey path
            If strLicenseKey = "" Then
                'check license is placed or not
                Return False
            Else
                If File.Exists(strLicenseKey) = False Then
                    ' A path that does not exist as given is retried relative to the application
                    ' base directory; if neither exists, the StreamReader below throws and the
                    ' catch returns False.
                    If File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & strLicenseKey) Then
                        strLicenseKey = System.AppDomain.CurrentDomain.BaseDirectory & strLicenseKey
                    End If
                End If
            End If
            'open license stream
            objStream = New StreamReader(strLicenseKey)
            Do
                strLine = objStream.ReadLine
                If Not strLine Is Nothing Then
                    strLine = strLine.Replace(";", " ")
                    strKey &= strLine & ";"
                End If
            Loop Until strLine Is Nothing
            objStream.Close()

            If strKey = "" Then Return False

            Dim strCleanKey = strKey.Substring(0, strKey.Length - 1)
            arrKey = strCleanKey.Split(";")

            If arrKey.Length <> 2 And arrKey.Length <> 3 Then
                Return False
            ElseIf arrKey.Length = 2 Then
                If arrKey(1) = GenerateKey(arrKey(0)) Then
                    Return True
                Else
                    Return False
                End If
            ElseIf arrKey.Length = 3 Then
                If arrKey(2) = GenerateKey(arrKey(0) & arrKey(1)) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Hashes the UTF-16 bytes of the input joined to a fixed seed string with SHA-1. BitConverter
    ''' gives upper-case hex pairs separated by dashes; after the dashes are removed, the first 16
    ''' hex digits are grouped as XXXX-XXXX-XXXX-XXXX, so key lines must use upper-case hex to
    ''' match.
    ''' </summary>
    Private Shared Function GenerateKey(ByVal cleanString As String) As String
        Dim clearBytes As [Byte]()
        Dim hashedBytes As [Byte]()
        Dim encoding As New UnicodeEncoding()
        Dim strHashData As String
        Dim seedString As String = "Wellatro"
        Dim sHashWithSalt As String

        clearBytes = encoding.GetBytes(cleanString & seedString)
        hashedBytes = CryptoConfig.CreateFromName("SHA1").ComputeHash(clearBytes)
        strHashData = BitConverter.ToString(hashedBytes)
        strHashData = strHashData.Replace("-", "")
        sHashWithSalt = strHashData.Substring(0, 4) & "-" & strHashData.Substring(4, 4) & "-" & strHashData.Substring(8, 4) & "-" & strHashData.Substring(12, 4)
        Return sHashWithSalt
    End Function


End Class
