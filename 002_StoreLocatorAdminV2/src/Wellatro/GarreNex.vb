Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web
Imports StoreLocatorAdminV2.Wellatro.Lookup


Namespace Wellatro
    ''' <summary>
    ''' Gathers the program's data access, mail, template, encryption, password and licence-check
    ''' helpers in one class whose shared fields load connection strings, paths and keys from
    ''' application settings when the type is first used. Most data methods build their statement as
    ''' text in the strSQL field, using SqlQuote and IntQuote for values. They then lower-case
    ''' strConnType to choose ODBC for Access or MySQL, or SqlClient for MS SQL, use a fresh
    ''' connection, and return a filled DataSet for reads or the affected row count for writes.
    ''' Writes return 1 without touching the database while the application's Demo flag is True, and
    ''' the Live flag sends store rows to one of ten tables chosen from the user ID.
    ''' </summary>
    Public Class GarreNex
        ''Connection String
        Private Shared strConnAccess As String = System.Configuration.ConfigurationManager.AppSettings("strConnStoreLocatorAccess")
        ''' <summary>
        ''' Shared initializers run once per application domain, so these fields keep the settings
        ''' as they were read on first use, and every instance sees the same values.
        ''' </summary>
        Private Shared strConnMySql As String = System.Configuration.ConfigurationManager.AppSettings("StrConnStoreLocatorMySQL")
        Private Shared strConnMsSql As String = System.Configuration.ConfigurationManager.AppSettings("StrConnStoreLocatorMsSQL")

        ''' <summary>
        ''' The EVTADORPREMIUM methods use these three strings instead of the store ones, so that
        ''' table can sit in a separate database. The branch is still chosen by strConnType.
        ''' </summary>
        Private Shared StrConnEvtaDorAccess As String = System.Configuration.ConfigurationManager.AppSettings("StrConnEvtaDorAccess")
        Private Shared StrConnEvtaDorMySQL As String = System.Configuration.ConfigurationManager.AppSettings("StrConnEvtaDorMySQL")
        Private Shared StrConnEvtaDorMsSQL As String = System.Configuration.ConfigurationManager.AppSettings("StrConnEvtaDorMsSQL")

        Private Shared strConnXML As String = System.Configuration.ConfigurationManager.AppSettings("StrConnStoreLocatorXML")
        ''' <summary>
        ''' Lower-cased and compared with "access", "mysql" and "mssql" in every data method. Any
        ''' other value skips the SQL entirely, and the method then falls back to its return type's
        ''' default.
        ''' </summary>
        Private Shared strConnType As String = System.Configuration.ConfigurationManager.AppSettings("strConnType")
        ''' <summary>
        ''' Scratch buffer for the statement being built. Every data method resets it before
        ''' appending, so calls on one instance must not overlap.
        ''' </summary>
        Private strSQL As String
        ''' <summary>
        ''' ReadTemplate joins this path to a file name by plain concatenation, so the setting has
        ''' to end with its own directory separator.
        ''' </summary>
        Private Shared strTemplatePath As String = System.Configuration.ConfigurationManager.AppSettings("strTemplatePath")
        ''' <summary>
        ''' EncryptString128Bit and DecryptString128Bit rewrite this field in place to exactly 32
        ''' characters. After the first call it stays at that length for every instance.
        ''' </summary>
        Private Shared strEncryptionKey As String = System.Configuration.ConfigurationManager.AppSettings("strEncryptionKey")
        ''' <summary>
        ''' Number of split store tables in live mode. A user's table suffix is UserID Mod 10, with
        ''' a remainder of 0 mapped to 10, so suffixes run from 1 to 10. getStoreCount names these
        ''' ten tables literally and has to change along with this value.
        ''' </summary>
        Private Shared intModuler As Integer = 10
        ''' <summary>
        ''' Shared by all instances. When it is True, addStore, updateStore, addConfiguration,
        ''' updateConfiguration and updateKeyword each add their category column and value, so the
        ''' database needs those columns before the flag is set.
        ''' </summary>
        Public Shared StoreCategories As Boolean = False

        ''' <summary>
        ''' Path of the licence file, either absolute or relative to the application base directory.
        ''' CheckRegistrationKey replaces a relative value with the full path once it finds the file
        ''' there.
        ''' </summary>
        Private Shared strLicenseKey As String = System.Configuration.ConfigurationManager.AppSettings("StrLicenseKey")

        ''Define default min and max password lengths.
        Private Shared DEFAULT_MIN_PASSWORD_LENGTH As Integer = 8
        ''' <summary>
        ''' Generate() passes these bounds, so a default password has 8, 9 or 10 characters.
        ''' </summary>
        Private Shared DEFAULT_MAX_PASSWORD_LENGTH As Integer = 10

        ''Define supported password characters divided into groups.
        ''You can add (or remove) characters to (from) these groups.
        Private Shared PASSWORD_CHARS_UCASE As String = "ABCDEFGHJKLMNPQRSTWXYZ"
        ''' <summary>
        ''' Generate copies each group with ToCharArray before shuffling the copy, so these strings
        ''' stay unchanged from one call to the next.
        ''' </summary>
        Private Shared PASSWORD_CHARS_NUMERIC As String = "23456789"
        ''' <summary>
        ''' Returns the distinct non-empty CATEGORIES values of stores that match the criteria set
        ''' in ostore. It reads STORE_TABLE even when the Live flag is set. An ID or UserID of 0, or
        ''' an empty string, adds no filter. State, City and Country use LIKE without added
        ''' wildcards, so they match whole values unless the caller's text itself contains % or _.
        ''' </summary>
        Public Function getCategories(ByVal ostore As Store) As Object
            Dim oExc As Exception
            Dim oDS As New DataSet
            strSQL = " SELECT DISTINCT CATEGORIES FROM STORE_TABLE"
            strSQL += " WHERE CATEGORIES IS NOT NULL AND CATEGORIES <> '' "
            ' ID is concatenated as a number and needs no quotes; the text fields below go through
            ' SqlQuote.
            If ostore.ID <> 0 Then
                strSQL += " AND ID =" & ostore.ID
            End If
            If ostore.ZipCode <> "" Then
                strSQL += " AND ZIPCODE =" & SqlQuote(ostore.ZipCode)
            End If
            If ostore.Name <> "" Then
                ' Name is wrapped in % on both sides, so it matches anywhere in the column. For
                ' example, "art" becomes '%art%' and finds "Smart Foods".
                strSQL += " AND NAME LIKE " & SqlQuote("%" & ostore.Name & "%")
            End If
            If ostore.State <> "" Then
                strSQL += " AND STATE LIKE " & SqlQuote(ostore.State)
            End If
            If ostore.City <> "" Then
                strSQL += " AND CITY LIKE " & SqlQuote(ostore.City)
            End If
            If ostore.Country <> "" Then
                strSQL += " AND COUNTRY LIKE " & SqlQuote(ostore.Country)
            End If
            If ostore.UserID <> 0 Then
                strSQL += " AND USERID =" & IntQuote(ostore.UserID)
            End If
            ' Access and MySQL share the ODBC classes and differ only in the connection string. A
            ' type outside the three names leaves the function without a Return, so it yields
            ' Nothing.
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection
                Dim oDa As OdbcDataAdapter
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oDa = New OdbcDataAdapter(strSQL, oConn)
                    oConn.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    ' Fill opens the closed connection itself and closes it again afterwards, so
                    ' no Open call is needed before it. Locale on the set and on the table governs
                    ' string comparison in sorts, filters and Select on the result.
                    oDa.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return oDS
                Catch oExc
                    ' Throw without an argument rethrows the original exception with its stack
                    ' trace intact, so the caller sees the provider's own error.
                    Throw
                Finally
                    oDS.Dispose()
                    oDa.Dispose()
                    oConn.Dispose()
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection
                Dim oDA As SqlDataAdapter
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oDA = New SqlDataAdapter(strSQL, oCon)
                    oCon.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDA.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return oDS
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDA.Dispose()
                    oCon.Dispose()
                End Try
            End If
        End Function
#Region "store Query"

        ''' <summary>
        ''' Returns every column of the stores that match the criteria set in oStore. It uses the
        ''' same filters and wildcard rules as getCategories, but in live mode it reads the table
        ''' belonging to the user. WHERE 1 = 1 lets each optional filter begin with AND, whether or
        ''' not an earlier filter was added.
        ''' </summary>
        Public Function getStore(ByVal oStore As Store) As Object
            Dim oExc As Exception
            Dim oDS As New DataSet
            ' Application("Live") is read on every call, so switching it at run time moves store
            ' reads and writes between STORE_TABLE and the ten split tables.
            If HttpContext.Current.Application("Live") = True Then
                ' Example: UserID 23 gives 23 Mod 10 = 3 and so STORE_TABLE_3. UserID 40 leaves
                ' remainder 0, which maps to STORE_TABLE_10. UserID 0 also lands in STORE_TABLE_10
                ' and then adds no USERID filter below.
                strSQL = " SELECT * FROM STORE_TABLE_" & IIf(oStore.UserID Mod intModuler = 0, intModuler, oStore.UserID Mod intModuler)
            Else
                strSQL = " SELECT * FROM STORE_TABLE "
            End If
            strSQL += " WHERE 1 = 1 "
            If oStore.ID <> 0 Then
                strSQL += " AND ID =" & oStore.ID
            End If
            If oStore.ZipCode <> "" Then
                strSQL += " AND ZIPCODE =" & SqlQuote(oStore.ZipCode)
            End If
            If oStore.Name <> "" Then
                strSQL += " AND NAME LIKE " & SqlQuote("%" & oStore.Name & "%")
            End If
            If oStore.State <> "" Then
                strSQL += " AND STATE LIKE " & SqlQuote(oStore.State)
            End If
            If oStore.City <> "" Then
                strSQL += " AND CITY LIKE " & SqlQuote(oStore.City)
            End If
            If oStore.Country <> "" Then
                strSQL += " AND COUNTRY LIKE " & SqlQuote(oStore.Country)
            End If
            If oStore.UserID <> 0 Then
                ' UserID goes through IntQuote while ID above is concatenated directly. Both still
                ' come out as bare numbers in the statement.
                strSQL += " AND USERID =" & IntQuote(oStore.UserID)
            End If
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oDa As OdbcDataAdapter = Nothing
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oDa = New OdbcDataAdapter(strSQL, oConn)
                    oConn.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDa.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return oDS
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDa.Dispose()
                    oConn = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oDA As SqlDataAdapter = Nothing
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oDA = New SqlDataAdapter(strSQL, oCon)
                    oCon.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDA.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return oDS
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDA.Dispose()
                    oCon = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Counts the rows of each of the ten split store tables in a single statement. The result
        ''' is a DataSet with ten single-column rows, one count per table, which a caller adds up
        ''' for the overall total.
        ''' </summary>
        Public Function getStoreCount(ByVal oStore As Store) As Object
            Dim oExc As Exception
            Dim oDS As New DataSet
            ' UNION ALL keeps every row, so two tables holding the same count still give two rows.
            ' A plain UNION would merge them, and the sum would come out short.
            strSQL = " SELECT COUNT(ID) FROM STORE_TABLE_1 UNION ALL "
            strSQL += " SELECT COUNT(ID) FROM STORE_TABLE_2 UNION ALL "
            strSQL += " SELECT COUNT(ID) FROM STORE_TABLE_3 UNION ALL "
            strSQL += " SELECT COUNT(ID) FROM STORE_TABLE_4 UNION ALL "
            strSQL += " SELECT COUNT(ID) FROM STORE_TABLE_5 UNION ALL "
            strSQL += " SELECT COUNT(ID) FROM STORE_TABLE_6 UNION ALL "
            strSQL += " SELECT COUNT(ID) FROM STORE_TABLE_7 UNION ALL "
            strSQL += " SELECT COUNT(ID) FROM STORE_TABLE_8 UNION ALL "
            strSQL += " SELECT COUNT(ID) FROM STORE_TABLE_9 UNION ALL "
            strSQL += " SELECT COUNT(ID) FROM STORE_TABLE_10 "
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oDa As OdbcDataAdapter = Nothing
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oDa = New OdbcDataAdapter(strSQL, oConn)
                    oConn.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDa.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return oDS
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDa.Dispose()
                    oConn = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oDA As SqlDataAdapter = Nothing
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oDA = New SqlDataAdapter(strSQL, oCon)
                    oCon.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDA.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return oDS
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDA.Dispose()
                    oCon = Nothing
                End Try
            End If
        End Function
#End Region

#Region "Store DML"

        ''' <summary>
        ''' Inserts one store row and returns the ExecuteNonQuery count, which is 1 on success. In
        ''' Demo mode it returns 1 with no database call. In live mode the row goes to the table
        ''' picked from oStore.UserID, so later reads, updates and deletes must pass the same UserID
        ''' to find it.
        ''' </summary>
        Public Function addStore(ByVal oStore As Store) As Object
            Dim oExc As Exception

            ' Demo mode reports one affected row without touching the database, so callers see the
            ' same success value as after a real insert.
            If HttpContext.Current.Application("Demo") = True Then
                addStore = 1
                Return addStore
            End If


            If HttpContext.Current.Application("Live") = True Then
                ' The table is chosen as in getStore: UserID 7 inserts into STORE_TABLE_7, and
                ' UserID 70 into STORE_TABLE_10.
                strSQL = " INSERT INTO STORE_TABLE_" & IIf(oStore.UserID Mod intModuler = 0, intModuler, oStore.UserID Mod intModuler) & " ("
            Else
                strSQL = " INSERT INTO STORE_TABLE ("
            End If
            ' The optional CATEGORIES column and its value both depend on StoreCategories, which
            ' keeps the column list and the value list in the same order. Changing one condition
            ' without the other would shift every following value into the wrong column.
            If StoreCategories Then
                strSQL += " CATEGORIES, "
            End If
            strSQL += " ZIPCODE, "
            strSQL += " NAME, "
            strSQL += " ADDRESS1, "
            strSQL += " ADDRESS2, "
            strSQL += " CITY, "
            strSQL += " STATE, "
            strSQL += " COUNTRY, "
            strSQL += " TELNO, "
            strSQL += " FAXNO, "
            strSQL += " EMAIL, "
            strSQL += " WEBSITE, "
            strSQL += " CUSTOM1, "
            strSQL += " CUSTOM2, "
            strSQL += " CUSTOM3, "
            strSQL += " CUSTOM4, "
            strSQL += " CUSTOM5, "
            strSQL += " PREFERRED, "
            strSQL += " HIDDEN, "
            strSQL += " USERID "
            strSQL += " )VALUES( "
            If StoreCategories Then
                strSQL += SqlQuote(oStore.Categories) & ","
            End If
            strSQL += SqlQuote(oStore.ZipCode) & ","
            strSQL += SqlQuote(oStore.Name) & ","
            strSQL += SqlQuote(oStore.Address1) & ","
            strSQL += SqlQuote(oStore.Address2) & ","
            strSQL += SqlQuote(oStore.City) & ","
            strSQL += SqlQuote(oStore.State) & ","
            strSQL += SqlQuote(oStore.Country) & ","
            strSQL += SqlQuote(oStore.TelNo) & ","
            strSQL += SqlQuote(oStore.FaxNo) & ","
            strSQL += SqlQuote(oStore.Email) & ","
            strSQL += SqlQuote(oStore.Website) & ","
            strSQL += SqlQuote(oStore.Custom1) & ","
            strSQL += SqlQuote(oStore.Custom2) & ","
            strSQL += SqlQuote(oStore.Custom3) & ","
            strSQL += SqlQuote(oStore.Custom4) & ","
            strSQL += SqlQuote(oStore.Custom5) & ","
            ' Preferred, Hidden and UserID are appended with & and no quoting, so the database
            ' receives each value's default string form.
            strSQL += oStore.Preferred & ","
            strSQL += oStore.Hidden & ","
            strSQL += oStore.UserID & ")"
            ' Either branch opens its own connection, runs the statement once and returns the row
            ' count. Exceptions from Open or ExecuteNonQuery propagate unchanged to the caller.
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oConn = Nothing
                    intRecordAffected = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oCmd As SqlCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oCon = Nothing
                    intRecordAffected = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Rewrites every column of the store whose ID matches and returns the affected row count,
        ''' which is 0 when no row has that ID. All listed columns are overwritten, so empty fields
        ''' in oStore are written as empty strings. In live mode the table comes from oStore.UserID,
        ''' which must be the user the store was saved under. The USERID column is also rewritten
        ''' from it.
        ''' </summary>
        Public Function updateStore(ByVal oStore As Store) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                updateStore = 1
                Return updateStore
            End If

            If HttpContext.Current.Application("Live") = True Then
                strSQL = " UPDATE STORE_TABLE_" & IIf(oStore.UserID Mod intModuler = 0, intModuler, oStore.UserID Mod intModuler) & " SET "
            Else
                strSQL = " UPDATE STORE_TABLE SET "
            End If
            ' Each optional assignment ends with a comma and is always followed by the fixed
            ' ZIPCODE assignment, so the SET list never ends in a comma.
            If StoreCategories Then
                strSQL += " CATEGORIES =" & SqlQuote(oStore.Categories) & ","
            End If
            strSQL += " ZIPCODE =" & SqlQuote(oStore.ZipCode) & ","
            strSQL += " NAME =" & SqlQuote(oStore.Name) & ","
            strSQL += " ADDRESS1 =" & SqlQuote(oStore.Address1) & ","
            strSQL += " ADDRESS2 =" & SqlQuote(oStore.Address2) & ","
            strSQL += " CITY =" & SqlQuote(oStore.City) & ","
            strSQL += " STATE =" & SqlQuote(oStore.State) & ","
            strSQL += " COUNTRY =" & SqlQuote(oStore.Country) & ","
            strSQL += " TELNO =" & SqlQuote(oStore.TelNo) & ","
            strSQL += " FAXNO =" & SqlQuote(oStore.FaxNo) & ","
            strSQL += " EMAIL =" & SqlQuote(oStore.Email) & ","
            strSQL += " WEBSITE =" & SqlQuote(oStore.Website) & ","
            strSQL += " CUSTOM1 =" & SqlQuote(oStore.Custom1) & ","
            strSQL += " CUSTOM2 =" & SqlQuote(oStore.Custom2) & ","
            strSQL += " CUSTOM3 =" & SqlQuote(oStore.Custom3) & ","
            strSQL += " CUSTOM4 =" & SqlQuote(oStore.Custom4) & ","
            strSQL += " CUSTOM5 =" & SqlQuote(oStore.Custom5) & ","
            ' Unlike addStore, Preferred and Hidden go through IntQuote here. The text sent is the
            ' same unless a value is Nothing, which becomes 0.
            strSQL += " PREFERRED =" & IntQuote(oStore.Preferred) & ","
            strSQL += " HIDDEN =" & IntQuote(oStore.Hidden) & ","
            strSQL += " USERID =" & IntQuote(oStore.UserID)
            ' ID is the only key and goes in unquoted, so it has to hold a numeric value.
            strSQL += " WHERE ID =" & oStore.ID
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oConn = Nothing
                    intRecordAffected = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oCmd As SqlCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oCon = Nothing
                    intRecordAffected = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Deletes the store with oStore.ID and returns how many rows were removed. It reads only
        ''' ID and, in live mode, UserID from oStore.
        ''' </summary>
        Public Function deleteStore(ByVal oStore As Store) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                deleteStore = 1
                Return deleteStore
            End If

            If HttpContext.Current.Application("Live") = True Then
                ' The table is picked from oStore.UserID. A delete made with another user's ID
                ' looks in a different table and returns 0 rows.
                strSQL = " DELETE FROM STORE_TABLE_" & IIf(oStore.UserID Mod intModuler = 0, intModuler, oStore.UserID Mod intModuler)
            Else
                strSQL = " DELETE FROM STORE_TABLE "
            End If
            strSQL += " WHERE ID =" & oStore.ID
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oConn = Nothing
                    intRecordAffected = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oCmd As SqlCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oCon = Nothing
                    intRecordAffected = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Removes every store owned by oStore.UserID and returns how many were removed, possibly
        ''' 0. In live mode all of one user's rows sit in a single table, so one DELETE covers them.
        ''' The USERID filter keeps other users out of it; for example, users 3 and 13 share
        ''' STORE_TABLE_3, and only the requested user's rows go.
        ''' </summary>
        Public Function deleteStoreByUser(ByVal oStore As Store) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                deleteStoreByUser = 1
                Return deleteStoreByUser
            End If

            If HttpContext.Current.Application("Live") = True Then
                strSQL = " DELETE FROM STORE_TABLE_" & IIf(oStore.UserID Mod intModuler = 0, intModuler, oStore.UserID Mod intModuler)
            Else
                strSQL = " DELETE FROM STORE_TABLE "
            End If
            strSQL += " WHERE USERID =" & oStore.UserID
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oConn = Nothing
                    intRecordAffected = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oCmd As SqlCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oCon = Nothing
                    intRecordAffected = Nothing
                End Try
            End If
        End Function

#End Region

#Region "Configuration Query & DML"

        ''' <summary>
        ''' Runs a SELECT of the two system-defined columns and reports only whether it succeeded.
        ''' It returns True when the query runs and False on any exception; the rows themselves are
        ''' discarded. An unknown connection type also gives False, the Boolean default. Unlike most
        ''' readers it does not rethrow, so a caller learns of a failure only through the False.
        ''' </summary>
        Public Function getSystemDefine() As Boolean
            Dim oExc As Exception
            Dim oDS As New DataSet
            strSQL = " SELECT SYSTEMDEFINERADIUS, SYSTEMDEFINEMAXRECORD FROM CONFIGURATION_TABLE "
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oDa As OdbcDataAdapter = Nothing
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oDa = New OdbcDataAdapter(strSQL, oConn)
                    oConn.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDa.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return True
                Catch oExc
                    Return False
                Finally
                    oDS.Dispose()
                    oDa.Dispose()
                    oConn.Dispose()
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oDA As SqlDataAdapter = Nothing
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oDA = New SqlDataAdapter(strSQL, oCon)
                    oCon.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDA.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return True
                Catch oExc
                    Return False
                Finally
                    oDS.Dispose()
                    oDA.Dispose()
                    oCon.Dispose()
                End Try
            End If

        End Function
        ''' <summary>
        ''' Returns configuration rows: all of them when oConfiguration.UserID is 0, or only that
        ''' user's rows otherwise.
        ''' </summary>
        Public Function getConfiguration(ByVal oConfiguration As Lookup.Configuration) As Object
            Dim oExc As Exception
            Dim oDS As New DataSet
            strSQL = " SELECT * FROM CONFIGURATION_TABLE "
            strSQL += " WHERE 1 = 1 "
            If oConfiguration.UserID <> 0 Then
                ' 0 means no filter here, while getUser uses -1 for the same purpose.
                strSQL += " AND USERID= " & IntQuote(oConfiguration.UserID)
            End If
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oDa As OdbcDataAdapter = Nothing
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oDa = New OdbcDataAdapter(strSQL, oConn)
                    oConn.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDa.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return oDS
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDa.Dispose()
                    oConn = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oDA As SqlDataAdapter = Nothing
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oDA = New SqlDataAdapter(strSQL, oCon)
                    oCon.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDA.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return oDS
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDA.Dispose()
                    oCon = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Inserts one configuration row for oConfiguration.UserID and returns the affected count,
        ''' or 1 in Demo mode. COUNTRYCODE and the label and message columns written by
        ''' updateKeyword are not in this list, so they are left for the database to fill or for
        ''' later updates.
        ''' </summary>
        Public Function addConfiguration(ByVal oConfiguration As Lookup.Configuration) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                addConfiguration = 1
                Return addConfiguration
            End If

            strSQL = " INSERT INTO CONFIGURATION_TABLE("
            strSQL += " EMAIL, "
            strSQL += " NAME, "
            strSQL += " HEADINGTEXT, "
            strSQL += " DEFAULTRADIUS, "
            strSQL += " SYSTEMDEFINERADIUS, "
            strSQL += " DEFAULTMAXRECORD, "
            strSQL += " SYSTEMDEFINEMAXRECORD, "
            strSQL += " MEASUREMENT ,"
            strSQL += " STOREHEADER ,"
            strSQL += " DISTANCEHEADER ,"
            strSQL += " ENABLEZIPCODE ,"
            strSQL += " ENABLENAME ,"
            strSQL += " ENABLEADDRESS1 ,"
            strSQL += " ENABLEADDRESS2 ,"
            strSQL += " ENABLECITY ,"
            strSQL += " ENABLESTATE ,"
            strSQL += " ENABLECOUNTRY ,"
            strSQL += " ENABLETELNO ,"
            strSQL += " ENABLEFAXNO ,"
            strSQL += " ENABLEEMAIL ,"
            strSQL += " ENABLEWEBSITE ,"
            strSQL += " ENABLECUSTOM1 ,"
            strSQL += " ENABLECUSTOM2 ,"
            strSQL += " ENABLECUSTOM3 ,"
            strSQL += " ENABLECUSTOM4 ,"
            strSQL += " ENABLECUSTOM5 ,"
            ' ENABLECATEGORIES follows the ENABLECUSTOM5 entry in both the column list and the
            ' value list. Each place is behind the same StoreCategories test, so the positions
            ' always agree.
            If StoreCategories Then
                strSQL += " ENABLECATEGORIES ,"
            End If
            strSQL += " GOOGLEMAP ,"
            strSQL += " MAPQUEST ,"
            strSQL += " YAHOOMAP ,"
            strSQL += " SHOWMAP ,"
            strSQL += " NEWPAGE ,"
            strSQL += " MAPTEXT ,"
            strSQL += " ACTIVE ,"
            strSQL += " ADMINMAXRECORD ,"
            strSQL += " FRONTENDMAXRECORD ,"
            strSQL += " ODDCOLOR ,"
            strSQL += " EVENCOLOR ,"
            strSQL += " HEADERCOLOR, "
            strSQL += " LOGOLINK, "
            strSQL += " USERID "
            strSQL += " )VALUES( "
            strSQL += SqlQuote(oConfiguration.Email) & ","
            strSQL += SqlQuote(oConfiguration.Name) & ","
            strSQL += SqlQuote(oConfiguration.HeadingText) & ","
            strSQL += IntQuote(oConfiguration.DefaultRadius) & ","
            strSQL += IntQuote(oConfiguration.SystemDefineRadius) & ","
            strSQL += IntQuote(oConfiguration.DefaultMaxRecord) & ","
            strSQL += IntQuote(oConfiguration.SystemDefineMaxRecord) & ","
            strSQL += SqlQuote(oConfiguration.Measurement) & ","
            strSQL += SqlQuote(oConfiguration.StoreHeader) & ","
            strSQL += SqlQuote(oConfiguration.DistanceHeader) & ","
            strSQL += IntQuote(oConfiguration.EnableZipCode) & ","
            strSQL += IntQuote(oConfiguration.EnableName) & ","
            strSQL += IntQuote(oConfiguration.EnableAddress1) & ","
            strSQL += IntQuote(oConfiguration.EnableAddress2) & ","
            strSQL += IntQuote(oConfiguration.EnableCity) & ","
            strSQL += IntQuote(oConfiguration.EnableState) & ","
            strSQL += IntQuote(oConfiguration.EnableCountry) & ","
            strSQL += IntQuote(oConfiguration.EnableTelNo) & ","
            strSQL += IntQuote(oConfiguration.EnableFaxNo) & ","
            strSQL += IntQuote(oConfiguration.EnableEmail) & ","
            strSQL += IntQuote(oConfiguration.EnableWebSite) & ","
            ' EnableCustom1 to EnableCustom5 pass through SqlQuote and are written as quoted text,
            ' while the other Enable flags go through IntQuote and are written bare.
            ' updateConfiguration keeps the same split.
            strSQL += SqlQuote(oConfiguration.EnableCustom1) & ","
            strSQL += SqlQuote(oConfiguration.EnableCustom2) & ","
            strSQL += SqlQuote(oConfiguration.EnableCustom3) & ","
            strSQL += SqlQuote(oConfiguration.EnableCustom4) & ","
            strSQL += SqlQuote(oConfiguration.EnableCustom5) & ","
            If StoreCategories Then
                strSQL += IntQuote(oConfiguration.EnableCategories) & ","
            End If
            strSQL += SqlQuote(oConfiguration.GoogleMap) & ","
            strSQL += SqlQuote(oConfiguration.MapQuest) & ","
            strSQL += SqlQuote(oConfiguration.YahooMap) & ","
            strSQL += IntQuote(oConfiguration.ShowMap) & ","
            strSQL += IntQuote(oConfiguration.NewPage) & ","
            strSQL += SqlQuote(oConfiguration.MapText) & ","
            strSQL += IntQuote(oConfiguration.Active) & ","
            strSQL += IntQuote(oConfiguration.AdminMaxRecord) & ","
            strSQL += IntQuote(oConfiguration.FrontEndMaxRecord) & ","
            strSQL += SqlQuote(oConfiguration.OddColor) & ","
            strSQL += SqlQuote(oConfiguration.EvenColor) & ","
            strSQL += SqlQuote(oConfiguration.HeaderColor) & ","
            strSQL += SqlQuote(oConfiguration.LogoLink) & ","
            strSQL += IntQuote(oConfiguration.UserID) & ")"
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oConn = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oCmd As SqlCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oCon = Nothing
                    intRecordAffected = Nothing
                End Try
            End If


        End Function

        ''' <summary>
        ''' Overwrites the display and search settings of every configuration row for
        ''' oConfiguration.UserID and returns the affected count, or 1 in Demo mode. Three values
        ''' tell it to leave a column unchanged: -1 in SystemDefineRadius, -1 in
        ''' SystemDefineMaxRecord, and "N/A" in CountryCode.
        ''' </summary>
        Public Function updateConfiguration(ByVal oConfiguration As Lookup.Configuration) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                updateConfiguration = 1
                Return updateConfiguration
            End If

            strSQL = " UPDATE CONFIGURATION_TABLE SET "
            strSQL += " EMAIL =" & SqlQuote(oConfiguration.Email) & ","
            strSQL += " NAME =" & SqlQuote(oConfiguration.Name) & ","
            strSQL += " HEADINGTEXT =" & SqlQuote(oConfiguration.HeadingText) & ","
            strSQL += " DEFAULTRADIUS =" & IntQuote(oConfiguration.DefaultRadius) & ","
            ' Example: a SystemDefineRadius of -1 leaves SYSTEMDEFINERADIUS out of the SET list
            ' entirely, so the stored value survives. Any other number, 0 included, is written.
            If oConfiguration.SystemDefineRadius <> -1 Then
                strSQL += " SYSTEMDEFINERADIUS =" & IntQuote(oConfiguration.SystemDefineRadius) & ","
            End If
            strSQL += " DEFAULTMAXRECORD =" & IntQuote(oConfiguration.DefaultMaxRecord) & ","
            If oConfiguration.SystemDefineMaxRecord <> -1 Then
                strSQL += " SYSTEMDEFINEMAXRECORD =" & IntQuote(oConfiguration.SystemDefineMaxRecord) & ","
            End If
            strSQL += " MEASUREMENT =" & SqlQuote(oConfiguration.Measurement) & ","
            ' Only the string "N/A" leaves the column alone. An empty CountryCode is written as
            ' ''.
            If oConfiguration.CountryCode <> "N/A" Then
                strSQL += " COUNTRYCODE =" & SqlQuote(oConfiguration.CountryCode) & ","
            End If
            strSQL += " STOREHEADER =" & SqlQuote(oConfiguration.StoreHeader) & ","
            strSQL += " DISTANCEHEADER =" & SqlQuote(oConfiguration.DistanceHeader) & ","
            strSQL += " ENABLEZIPCODE =" & IntQuote(oConfiguration.EnableZipCode) & ","
            strSQL += " ENABLENAME =" & IntQuote(oConfiguration.EnableName) & ","
            strSQL += " ENABLEADDRESS1 =" & IntQuote(oConfiguration.EnableAddress1) & ","
            strSQL += " ENABLEADDRESS2 =" & IntQuote(oConfiguration.EnableAddress2) & ","
            strSQL += " ENABLECITY =" & IntQuote(oConfiguration.EnableCity) & ","
            strSQL += " ENABLESTATE =" & IntQuote(oConfiguration.EnableState) & ","
            strSQL += " ENABLECOUNTRY =" & IntQuote(oConfiguration.EnableCountry) & ","
            strSQL += " ENABLETELNO =" & IntQuote(oConfiguration.EnableTelNo) & ","
            strSQL += " ENABLEFAXNO =" & IntQuote(oConfiguration.EnableFaxNo) & ","
            strSQL += " ENABLEEMAIL =" & IntQuote(oConfiguration.EnableEmail) & ","
            strSQL += " ENABLEWEBSITE =" & IntQuote(oConfiguration.EnableWebSite) & ","
            strSQL += " ENABLECUSTOM1 =" & SqlQuote(oConfiguration.EnableCustom1) & ","
            strSQL += " ENABLECUSTOM2 =" & SqlQuote(oConfiguration.EnableCustom2) & ","
            strSQL += " ENABLECUSTOM3 =" & SqlQuote(oConfiguration.EnableCustom3) & ","
            strSQL += " ENABLECUSTOM4 =" & SqlQuote(oConfiguration.EnableCustom4) & ","
            strSQL += " ENABLECUSTOM5 =" & SqlQuote(oConfiguration.EnableCustom5) & ","
            If StoreCategories Then
                strSQL += " ENABLECATEGORIES =" & IntQuote(oConfiguration.EnableCategories) & ","
            End If
            strSQL += " GOOGLEMAP =" & SqlQuote(oConfiguration.GoogleMap) & ","
            strSQL += " MAPQUEST =" & SqlQuote(oConfiguration.MapQuest) & ","
            strSQL += " YAHOOMAP =" & SqlQuote(oConfiguration.YahooMap) & ","
            strSQL += " SHOWMAP =" & IntQuote(oConfiguration.ShowMap) & ","
            strSQL += " NEWPAGE =" & IntQuote(oConfiguration.NewPage) & ","
            strSQL += " MAPTEXT =" & SqlQuote(oConfiguration.MapText) & ","
            strSQL += " ACTIVE =" & IntQuote(oConfiguration.Active) & ","
            strSQL += " ADMINMAXRECORD =" & IntQuote(oConfiguration.AdminMaxRecord) & ","
            strSQL += " FRONTENDMAXRECORD =" & IntQuote(oConfiguration.FrontEndMaxRecord) & ","
            strSQL += " ODDCOLOR =" & SqlQuote(oConfiguration.OddColor) & ","
            strSQL += " EVENCOLOR =" & SqlQuote(oConfiguration.EvenColor) & ","
            strSQL += " HEADERCOLOR =" & SqlQuote(oConfiguration.HeaderColor) & ","
            strSQL += " LOGOLINK =" & SqlQuote(oConfiguration.LogoLink)
            ' The WHERE clause uses UserID alone, and USERID is not in the SET list, so this
            ' method cannot move a configuration row to another owner.
            strSQL += " WHERE USERID =" & oConfiguration.UserID
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oConn = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oCmd As SqlCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oCon = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Stores the user's custom label and message texts, separately from updateConfiguration,
        ''' and returns the affected count, or 1 in Demo mode. Every value here goes through
        ''' SqlQuote and is written as quoted text, even the range and maximum-record labels.
        ''' </summary>
        Public Function updateKeyword(ByVal oConfiguration As Lookup.Configuration) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                updateKeyword = 1
                Return updateKeyword
            End If

            strSQL = " UPDATE CONFIGURATION_TABLE SET "
            strSQL += " CUSTOMDISTANCE =" & SqlQuote(oConfiguration.CustomDistance) & ","
            strSQL += " CUSTOMMAXRECORD =" & SqlQuote(oConfiguration.CustomMaxRecord) & ","
            strSQL += " CUSTOMZIPCODE =" & SqlQuote(oConfiguration.CustomZIPCode) & ","
            strSQL += " CUSTOMGO =" & SqlQuote(oConfiguration.CustomGo) & ","
            strSQL += " CUSTOMADVANCESEARCH =" & SqlQuote(oConfiguration.CustomAdvanceSearch) & ","
            strSQL += " CUSTOMBASICSEARCH =" & SqlQuote(oConfiguration.CustomBasicSearch) & ","
            strSQL += " CUSTOMCITY =" & SqlQuote(oConfiguration.CustomCity) & ","
            strSQL += " CUSTOMSTATE =" & SqlQuote(oConfiguration.CustomState) & ","
            strSQL += " CUSTOMMILES =" & SqlQuote(oConfiguration.CustomMiles) & ","
            strSQL += " CUSTOMKILOMETERS =" & SqlQuote(oConfiguration.CustomKilometers) & ","
            strSQL += " CUSTOMWEBSITE =" & SqlQuote(oConfiguration.CustomWebSite) & ","
            strSQL += " CUSTOMEMAIL =" & SqlQuote(oConfiguration.CustomEmail) & ","
            strSQL += " CUSTOMTELNO =" & SqlQuote(oConfiguration.CustomTelNo) & ","
            strSQL += " CUSTOMFAXNO =" & SqlQuote(oConfiguration.CustomFaxNo) & ","
            strSQL += " CUSTOMSORTBY =" & SqlQuote(oConfiguration.CustomSortBy) & ","
            strSQL += " CUSTOMSORTDISTANCE =" & SqlQuote(oConfiguration.CustomSortDistance) & ","
            strSQL += " CUSTOMSORTNAME =" & SqlQuote(oConfiguration.CustomSortName) & ","
            strSQL += " CUSTOMSORTADDRESS =" & SqlQuote(oConfiguration.CustomSortAddress) & ","
            strSQL += " CUSTOMSORTCITY =" & SqlQuote(oConfiguration.CustomSortCity) & ","
            strSQL += " CUSTOMSORTSTATE =" & SqlQuote(oConfiguration.CustomSortState) & ","
            strSQL += " CUSTOMSORTCOUNTRY =" & SqlQuote(oConfiguration.CustomSortCountry) & ","
            strSQL += " CUSTOMDISTANCERANGE =" & SqlQuote(oConfiguration.CustomDistanceRange) & ","
            strSQL += " CUSTOMMAXRECORDRANGE =" & SqlQuote(oConfiguration.CustomMaxRecordRange) & ","
            If StoreCategories Then
                ' CUSTOMCATEGORIES comes before the three message columns, which are always
                ' written. Its trailing comma is therefore always followed by another assignment.
                strSQL += " CUSTOMCATEGORIES =" & SqlQuote(oConfiguration.CustomCategories) & ","
            End If
            strSQL += " MSGZIPCODEEMPTY =" & SqlQuote(oConfiguration.MsgZIPCodeEmpty) & ","
            strSQL += " MSGRESULTEMPTY =" & SqlQuote(oConfiguration.MsgResultEmpty) & ","
            strSQL += " MSGMISSINGPARAM =" & SqlQuote(oConfiguration.MsgMissingParam)
            strSQL += " WHERE USERID =" & oConfiguration.UserID
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oConn = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oCmd As SqlCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oCon = Nothing
                End Try
            End If
        End Function

#End Region


#Region "Store Categories"
        ''' <summary>
        ''' Reports whether a DISTINCT read of the CATEGORIES column on STORE_TABLE succeeds. It
        ''' returns True when the query runs, and False on any exception or an unknown connection
        ''' type. It does not set StoreCategories itself.
        ''' </summary>
        Public Function getStoreCategories() As Boolean
            Dim oExc As Exception
            Dim oDS As New DataSet
            strSQL = " SELECT distinct CATEGORIES FROM STORE_TABLE "
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection
                Dim oDa As OdbcDataAdapter
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oDa = New OdbcDataAdapter(strSQL, oConn)
                    oConn.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDa.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return True
                Catch oExc
                    Return False
                Finally
                    oDS.Dispose()
                    oDa.Dispose()
                    oConn.Dispose()
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection
                Dim oDA As SqlDataAdapter
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oDA = New SqlDataAdapter(strSQL, oCon)
                    oCon.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDA.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return True
                Catch oExc
                    Return False
                Finally
                    oDS.Dispose()
                    oDA.Dispose()
                    oCon.Dispose()
                End Try
            End If
        End Function

#End Region

#Region "User"
        ''' <summary>
        ''' Returns USER_TABLE rows that match the criteria set in oUser. Here -1, not 0, marks
        ''' UserID and IsActive as unset, so a UserID of 0 is a real filter. UserName and
        ''' UserPassword are matched by exact equality, so a caller can test a sign-in by checking
        ''' whether any row comes back.
        ''' </summary>
        Public Function getUser(ByVal oUser As User) As DataSet
            Dim oExc As Exception
            Dim oDS As New DataSet
            strSQL = " SELECT * FROM USER_TABLE "
            strSQL += " WHERE 1 = 1 "
            If oUser.UserID <> -1 Then
                strSQL += " AND USERID =" & IntQuote(oUser.UserID)
            End If
            If oUser.IsActive <> -1 Then
                strSQL += " AND ISACTIVE =" & IntQuote(oUser.IsActive)
            End If
            If oUser.UserName <> "" Then
                strSQL += " AND USERNAME =" & SqlQuote(oUser.UserName)
            End If
            If oUser.UserPassword <> "" Then
                strSQL += " AND USERPASSWORD =" & SqlQuote(oUser.UserPassword)
            End If
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oDa As OdbcDataAdapter = Nothing
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oDa = New OdbcDataAdapter(strSQL, oConn)
                    oConn.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDa.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return oDS
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDa.Dispose()
                    oConn = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oDA As SqlDataAdapter = Nothing
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oDA = New SqlDataAdapter(strSQL, oCon)
                    oCon.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDA.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return oDS
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDA.Dispose()
                    oCon = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Inserts a user with name, password and active flag and returns the affected count.
        ''' USERID is not supplied, so the table has to generate it.
        ''' </summary>
        Public Function addUser(ByVal oUser As User) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                addUser = 1
                Return addUser
            End If

            strSQL = " INSERT INTO USER_TABLE ("
            strSQL += " USERNAME, "
            strSQL += " USERPASSWORD, "
            strSQL += " ISACTIVE "
            strSQL += ") VALUES ( "
            strSQL += SqlQuote(oUser.UserName) & ","
            strSQL += SqlQuote(oUser.UserPassword) & ","
            strSQL += IntQuote(oUser.IsActive) & ")"
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oConn = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oCmd As SqlCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oCon = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Replaces the stored password of the user with oUser.UserID by oUser.UserPassword exactly
        ''' as given, and returns the affected count.
        ''' </summary>
        Public Function updateUserPassword(ByVal oUser As User) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                updateUserPassword = 1
                Return updateUserPassword
            End If

            strSQL = " UPDATE USER_TABLE SET "
            strSQL += " USERPASSWORD =" & SqlQuote(oUser.UserPassword)
            strSQL += " WHERE USERID =" & IntQuote(oUser.UserID)
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oConn = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oCmd As SqlCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oCon = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' IsActive is converted to text and passed through SqlQuote, so it is sent quoted, for
        ''' example '1'. addUser instead writes it bare through IntQuote. The overload taking a
        ''' WebUser further down does the same for WEB_USER_TABLE, and the argument's type decides
        ''' which overload runs.
        ''' </summary>
        Public Function updateUserIsActive(ByVal oUser As User) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                updateUserIsActive = 1
                Return updateUserIsActive
            End If

            strSQL = " UPDATE USER_TABLE SET "
            strSQL += " ISACTIVE =" & SqlQuote(oUser.IsActive)
            strSQL += " WHERE USERID =" & IntQuote(oUser.UserID)
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oConn = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oCmd As SqlCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oCon = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Deletes one row from USER_TABLE by UserID. Only that table is touched; the user's stores
        ''' are removed separately by deleteStoreByUser.
        ''' </summary>
        Public Function deleteUser(ByVal oUser As User) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                deleteUser = 1
                Return deleteUser
            End If

            strSQL = " DELETE FROM USER_TABLE "
            strSQL += " WHERE USERID =" & IntQuote(oUser.UserID)
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oConn = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oCmd As SqlCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oCon = Nothing
                End Try
            End If
        End Function

#End Region

#Region "Common function"

        ''' <summary>
        ''' Renders a date as a quoted SQL literal, or as the bare word null for the uninitialised
        ''' value. A time-only literal such as #12:00:00 AM# carries the first day of year 1, so it
        ''' equals the default Date, while a real date at midnight is still formatted. The time part
        ''' is dropped. In a .NET custom format '/' stands for the current culture's date separator,
        ''' so the text follows the server's culture.
        ''' </summary>
        Public Function DateQuote(ByVal dateParam As DateTime) As Object
            If dateParam = #12:00:00 AM# Then
                Return "null"
            Else
                Return "'" & Format(dateParam, "yyyy/MM/dd") & "'"
            End If
        End Function

        ''' <summary>
        ''' Maps a database null to "" or 0 and passes other values through. The return type is
        ''' String, so the numeric branch comes back as "0", and any other value is converted to its
        ''' string form.
        ''' </summary>
        Public Function DBNull(ByVal oParam As Object, Optional ByVal IsString As Boolean = True) As String
            If IsString Then
                Return IIf(IsDBNull(oParam), "", oParam)
            Else
                Return IIf(IsDBNull(oParam), 0, oParam)
            End If
        End Function

        ''' <summary>
        ''' Wraps text in single quotes for splicing into SQL and doubles each embedded quote, so
        ''' it's becomes 'it''s'. strParam must not be Nothing, because Replace is called on it
        ''' directly.
        ''' </summary>
        Public Function SqlQuote(ByVal strParam As String) As Object
            ' Only MySQL reads a backslash as an escape in a string literal.
            If strConnType.ToLower <> "mysql" Then Return "'" & strParam.Replace("'", "''") & "'"
            ' Under MySQL a path such as C:\data becomes 'C:\\data', which MySQL reads back as a
            ' single backslash.
            Return "'" & strParam.Replace("'", "''").Replace("\", "\\") & "'"
        End Function

        ''' <summary>
        ''' Returns 0 for Nothing and otherwise the value unchanged, for bare concatenation into
        ''' SQL. A boxed value type is never Nothing, so Integer properties pass through as they
        ''' are; only reference-typed values such as an unset String become 0.
        ''' </summary>
        Public Function IntQuote(ByVal oParam As Object) As Object
            If oParam Is Nothing Then
                Return 0
            Else
                Return oParam
            End If
        End Function


        ''' <summary>
        ''' Sends a plain-text message through the SMTP host named in the strSMTPServerName setting,
        ''' which is read again on each call. Two fixed addresses are always added as Bcc, and a
        ''' fixed sender is used when From is empty. It returns True on success and False on any
        ''' exception, and the exception itself is discarded. Disposing the message also releases
        ''' any attachment file.
        ''' </summary>
        Public Function SendMail(ByVal oEmail As Email) As Boolean
            Dim oClient As System.Net.Mail.SmtpClient = New System.Net.Mail.SmtpClient
            Dim oMsg As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage
            Dim strSMTPServerName As String = System.Configuration.ConfigurationManager.AppSettings("strSMTPServerName")
            Try
                oClient.Host = strSMTPServerName
                ' MailAddressCollection.Add accepts a comma-separated list, so Send_To and Cc may
                ' each carry several addresses.
                oMsg.To.Add(oEmail.Send_To)
                If oEmail.Cc <> "" Then
                    oMsg.CC.Add(oEmail.Cc)
                End If
                oMsg.Bcc.Add("staff@mail.example")
                oMsg.Bcc.Add("sales@mail.example")
                If oEmail.From = "" Then
                    oMsg.From = New System.Net.Mail.MailAddress("sales@mail.example")
                Else
                    oMsg.From = oEmail.From
                End If
                If oEmail.Reply_To <> "" Then
                    oMsg.Headers.Add("Reply-To", oEmail.Reply_To)
                End If
                oMsg.IsBodyHtml = False
                oMsg.Subject = oEmail.Subject
                oMsg.Body = oEmail.Body
                ' Attachment opens the file when it is constructed, so a missing path throws into
                ' the Catch and the method returns False without sending.
                If oEmail.Attachment_Path <> "" Then
                    oMsg.Attachments.Add(New System.Net.Mail.Attachment(oEmail.Attachment_Path))
                End If
                oClient.Send(oMsg)
                Return True
            Catch
                Return False
            Finally
                oMsg.Dispose()
                oMsg = Nothing
                oClient = Nothing
                strSMTPServerName = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Loads a mail template: the first line of the file becomes the subject, and everything
        ''' after it becomes the body. The same Email object is filled and returned. File.OpenText
        ''' reads the file as UTF-8, and a missing file raises an exception to the caller.
        ''' </summary>
        Public Function ReadTemplate(ByVal strFileName As String, ByVal oEmail As Email) As Email
            Dim strCompletePath As String
            strCompletePath = strTemplatePath & strFileName
            Dim objReader As StreamReader = File.OpenText(strCompletePath)
            ' ReadLine returns the subject without its line break, and ReadToEnd then gives the
            ' rest of the file unchanged as the body.
            oEmail.Subject = objReader.ReadLine()
            oEmail.Body = objReader.ReadToEnd()
            objReader.Close()
            Return oEmail
        End Function

        ''' <summary>
        ''' Returns all rows of COUNTRY_TABLE sorted by COUNTRY_NAME, through the same Access, MySQL
        ''' or MS SQL branches as the other readers.
        ''' </summary>
        Public Function getCountry() As Object
            Dim oExc As Exception
            Dim oDS As New DataSet
            strSQL = " SELECT * FROM COUNTRY_TABLE ORDER BY COUNTRY_NAME"
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection
                Dim oDa As OdbcDataAdapter
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oDa = New OdbcDataAdapter(strSQL, oConn)
                    oConn.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDa.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return oDS
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDa = Nothing
                    oConn = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection
                Dim oDA As SqlDataAdapter
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oDA = New SqlDataAdapter(strSQL, oCon)
                    oCon.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDA.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return oDS
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDA = Nothing
                    oCon = Nothing
                End Try
            End If
        End Function


#End Region

#Region "Web User"
        ''' <summary>
        ''' Returns WEB_USER_TABLE rows that match the criteria set in oWebUser. A WebUserID of 0
        ''' and an IsActive of -1 add no filter. Only the MySQL connection type is handled; for
        ''' Access or MS SQL the function ends without a Return and yields Nothing. WEBUSERNAME uses
        ''' LIKE with no added wildcards, so it matches whole names unless the caller supplies % or
        ''' _.
        ''' </summary>
        Public Function getWebUser(ByVal oWebUser As WebUser) As Object
            Dim oExc As Exception
            Dim oDS As New DataSet
            strSQL = " SELECT * FROM WEB_USER_TABLE "
            strSQL += " WHERE 1 = 1 "
            If oWebUser.WebUserID <> 0 Then
                strSQL += " AND WEBUSERID =" & IntQuote(oWebUser.WebUserID)
            End If
            If oWebUser.WebUserEmail <> "" Then
                strSQL += " AND WEBUSEREMAIL =" & SqlQuote(oWebUser.WebUserEmail)
            End If
            If oWebUser.WebUserPassword <> "" Then
                strSQL += " AND WEBUSERPASSWORD =" & SqlQuote(oWebUser.WebUserPassword)
            End If
            If oWebUser.WebUserName <> "" Then
                strSQL += " AND WEBUSERNAME LIKE " & SqlQuote(oWebUser.WebUserName)
            End If
            If oWebUser.IsActive <> -1 Then
                strSQL += " AND ISACTIVE =" & IntQuote(oWebUser.IsActive)
            End If
            If strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oDa As OdbcDataAdapter = Nothing
                Try
                    oConn = New OdbcConnection(strConnMySql)
                    oDa = New OdbcDataAdapter(strSQL, oConn)
                    oConn.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDa.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return oDS
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDa = Nothing
                    oConn = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Uses the same filters and MySQL-only rule as getWebUser, but returns one row whose
        ''' RECORD_COUNT column holds the number of matches. COUNT(WEBUSERID) skips rows where that
        ''' column is null.
        ''' </summary>
        Public Function getWebUserCount(ByVal oWebUser As WebUser) As Object
            Dim oExc As Exception
            Dim oDS As New DataSet
            strSQL = " SELECT COUNT(WEBUSERID) AS RECORD_COUNT FROM WEB_USER_TABLE "
            strSQL += " WHERE 1 = 1 "
            If oWebUser.WebUserID <> 0 Then
                strSQL += " AND WEBUSERID =" & IntQuote(oWebUser.WebUserID)
            End If
            If oWebUser.WebUserEmail <> "" Then
                strSQL += " AND WEBUSEREMAIL =" & SqlQuote(oWebUser.WebUserEmail)
            End If
            If oWebUser.WebUserPassword <> "" Then
                strSQL += " AND WEBUSERPASSWORD =" & SqlQuote(oWebUser.WebUserPassword)
            End If
            If oWebUser.WebUserName <> "" Then
                strSQL += " AND WEBUSERNAME LIKE " & SqlQuote(oWebUser.WebUserName)
            End If
            If oWebUser.IsActive <> -1 Then
                strSQL += " AND ISACTIVE =" & IntQuote(oWebUser.IsActive)
            End If
            If strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oDa As OdbcDataAdapter = Nothing
                Try
                    oConn = New OdbcConnection(strConnMySql)
                    oDa = New OdbcDataAdapter(strSQL, oConn)
                    oConn.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDa.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                    Return oDS
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDa = Nothing
                    oConn = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Inserts a web user on MySQL only and returns the affected count, 1 in Demo mode, or
        ''' Nothing for other connection types. WEBUSERID is not supplied, so the table has to
        ''' generate it.
        ''' </summary>
        Public Function addWebUser(ByVal oWebUser As WebUser) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                addWebUser = 1
                Return addWebUser
            End If

            strSQL = " INSERT INTO WEB_USER_TABLE ("
            strSQL += " WEBUSERNAME, "
            strSQL += " WEBUSERPASSWORD, "
            strSQL += " WEBUSEREMAIL, "
            strSQL += " ADDRESS1, "
            strSQL += " ADDRESS2, "
            strSQL += " CITY, "
            strSQL += " STATE, "
            strSQL += " COUNTRY, "
            strSQL += " TELNO, "
            strSQL += " FAXNO, "
            strSQL += " COMPANYNAME, "
            strSQL += " ISACTIVE "
            strSQL += " ) VALUES ( "
            strSQL += SqlQuote(oWebUser.WebUserName) & ","
            strSQL += SqlQuote(oWebUser.WebUserPassword) & ","
            strSQL += SqlQuote(oWebUser.WebUserEmail) & ","
            strSQL += SqlQuote(oWebUser.Address1) & ","
            strSQL += SqlQuote(oWebUser.Address2) & ","
            strSQL += SqlQuote(oWebUser.City) & ","
            strSQL += SqlQuote(oWebUser.State) & ","
            strSQL += SqlQuote(oWebUser.Country) & ","
            strSQL += SqlQuote(oWebUser.TelNo) & ","
            strSQL += SqlQuote(oWebUser.FaxNo) & ","
            strSQL += SqlQuote(oWebUser.CompanyName) & ","
            strSQL += IntQuote(oWebUser.IsActive) & ")"
            If strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oConn = New OdbcConnection(strConnMySql)
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oConn = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Rewrites the profile fields of the web user with WebUserID, on MySQL only. Password,
        ''' email and IsActive are not in the SET list. updateWebUserPassword and the WebUser
        ''' overload of updateUserIsActive change the password and the flag, and the email is not
        ''' written here.
        ''' </summary>
        Public Function updateWebUser(ByVal oWebUser As WebUser) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                updateWebUser = 1
                Return updateWebUser
            End If

            strSQL = " UPDATE WEB_USER_TABLE SET "
            strSQL += " WEBUSERNAME =" & SqlQuote(oWebUser.WebUserName) & ","
            strSQL += " ADDRESS1 =" & SqlQuote(oWebUser.Address1) & ","
            strSQL += " ADDRESS2 =" & SqlQuote(oWebUser.Address2) & ","
            strSQL += " CITY =" & SqlQuote(oWebUser.City) & ","
            strSQL += " STATE =" & SqlQuote(oWebUser.State) & ","
            strSQL += " COUNTRY =" & SqlQuote(oWebUser.Country) & ","
            strSQL += " TELNO =" & SqlQuote(oWebUser.TelNo) & ","
            strSQL += " FAXNO =" & SqlQuote(oWebUser.FaxNo) & ","
            strSQL += " COMPANYNAME =" & SqlQuote(oWebUser.CompanyName)
            strSQL += " WHERE WEBUSERID =" & IntQuote(oWebUser.WebUserID)
            If strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oConn = New OdbcConnection(strConnMySql)
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oConn = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Unlike the other web-user writers, this one handles all three connection types. The
        ''' password is stored exactly as passed.
        ''' </summary>
        Public Function updateWebUserPassword(ByVal oWebUser As WebUser) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                updateWebUserPassword = 1
                Return updateWebUserPassword
            End If

            strSQL = " UPDATE WEB_USER_TABLE SET "
            strSQL += " WEBUSERPASSWORD =" & SqlQuote(oWebUser.WebUserPassword)
            strSQL += " WHERE WEBUSERID =" & IntQuote(oWebUser.WebUserID)
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    intRecordAffected = Nothing
                    oConn = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oCmd As SqlCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oCon = Nothing
                    intRecordAffected = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' The overload chosen when the argument is a WebUser. It sets WEB_USER_TABLE.ISACTIVE as
        ''' quoted text, as the User overload does for USER_TABLE, and it handles all three
        ''' connection types.
        ''' </summary>
        Public Function updateUserIsActive(ByVal oWebUser As WebUser) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                updateUserIsActive = 1
                Return updateUserIsActive
            End If

            strSQL = " UPDATE WEB_USER_TABLE SET "
            strSQL += " ISACTIVE =" & SqlQuote(oWebUser.IsActive)
            strSQL += " WHERE WEBUSERID =" & IntQuote(oWebUser.WebUserID)
            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(strConnAccess)
                    Else
                        oConn = New OdbcConnection(strConnMySql)
                    End If
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oConn = Nothing
                    intRecordAffected = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oCmd As SqlCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oCon = New SqlConnection(strConnMsSql)
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oCon = Nothing
                    intRecordAffected = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Deletes the web user with WebUserID on MySQL only. Other connection types return Nothing
        ''' without running SQL.
        ''' </summary>
        Public Function deleteWebUser(ByVal oWebUser As WebUser) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                deleteWebUser = 1
                Return deleteWebUser
            End If

            strSQL = " DELETE FROM WEB_USER_TABLE "
            strSQL += " WHERE WEBUSERID =" & IntQuote(oWebUser.WebUserID)
            If strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oConn = New OdbcConnection(strConnMySql)
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oConn = Nothing
                    intRecordAffected = Nothing
                End Try
            End If
        End Function

#End Region

#Region "Encrypt / Check Registration Key"

        ''' <summary>
        ''' Encrypts text with RijndaelManaged in its default CBC mode with PKCS7 padding and
        ''' returns the cipher bytes as Base64. Thirty-two ASCII key characters make a 256-bit key,
        ''' and the 16-byte IV fits the default 128-bit block. DecryptString128Bit builds the same
        ''' sixteen IV bytes, so its output decrypts there as long as strEncryptionKey holds the
        ''' same text.
        ''' </summary>
        Public Function EncryptString128Bit(ByVal vstrTextToBeEncrypted As String) As String
            Dim bytCipherText() As Byte = Nothing
            ' The initialization vector is fixed; the key is taken from the configuration
            ' and padded or cut to 32 characters.
            Dim bytIV(15) As Byte
            bytIV(0) = 121
            bytIV(1) = 241
            bytIV(2) = 10
            bytIV(3) = 1
            bytIV(4) = 132
            bytIV(5) = 74
            bytIV(6) = 11
            bytIV(7) = 39
            bytIV(8) = 255
            bytIV(9) = 91
            bytIV(10) = 45
            bytIV(11) = 78
            bytIV(12) = 14
            bytIV(13) = 211
            bytIV(14) = 22
            bytIV(15) = 62
            ' bytIVBackup is a second reference to the same array, not a copy, because arrays are
            ' reference types.
            Dim bytIVBackup() As Byte = bytIV
            Dim lngStrLen As Long
            Dim XferMS As New IO.MemoryStream
            Dim ctStream As CryptoStream
            ' Decryption strips null characters from its result, so they are removed here first.
            ' Encoding.ASCII below turns each character above 127 into '?', so such text does not
            ' come back unchanged.
            vstrTextToBeEncrypted = StripNullCharacters(vstrTextToBeEncrypted)
            ' Turn the input string into a byte array.
            Dim bytPlainText() As Byte = System.Text.Encoding.ASCII.GetBytes(vstrTextToBeEncrypted.ToCharArray)

            ' Example: a 20-character setting gets 12 X characters appended, and a 40-character
            ' one keeps its first 32. The shared field keeps the adjusted value, so later calls
            ' find it already 32 long and take the first branch.
            lngStrLen = Len(strEncryptionKey)
            If lngStrLen >= 32 Then
                strEncryptionKey = Left(strEncryptionKey, 32)
            Else
                lngStrLen = Len(strEncryptionKey)
                Dim lngAddstring As Integer = 32 - lngStrLen
                strEncryptionKey = strEncryptionKey & StrDup(lngAddstring, "X")
            End If

            Dim bytKey() As Byte = System.Text.Encoding.ASCII.GetBytes(strEncryptionKey.ToCharArray)
            Dim cspRM As New System.Security.Cryptography.RijndaelManaged

            Try
                ' FlushFinalBlock writes the last block with its padding. Five plaintext bytes
                ' therefore give 16 cipher bytes, 24 Base64 characters, and exactly 16 plaintext
                ' bytes give 32 cipher bytes.
                ctStream = New CryptoStream(XferMS, cspRM.CreateEncryptor(bytKey, bytIVBackup), System.Security.Cryptography.CryptoStreamMode.Write)
                ctStream.Write(bytPlainText, 0, bytPlainText.Length)
                ctStream.FlushFinalBlock()
                bytCipherText = XferMS.ToArray()
                XferMS.Close()
                ctStream.Close()
            Catch
            End Try
            ' If anything in the Try failed, bytCipherText is still Nothing and ToBase64String
            ' throws ArgumentNullException here, so the error reaches the caller from this line.
            Dim strReturn As String = Convert.ToBase64String(bytCipherText)
            Return strReturn
        End Function

        ''' <summary>
        ''' Reverses EncryptString128Bit: it decodes the Base64, then decrypts with the same
        ''' 32-character key and the same sixteen IV bytes. Here the array named bytKey is the IV,
        ''' while bytKey1 holds the real key. Invalid Base64 throws before the Try. Errors inside
        ''' the Try are swallowed, and whatever bytes were read are returned.
        ''' </summary>
        Public Function DecryptString128Bit(ByVal vstrStringToBeDecrypted As String) As String
            ' First, set up the initialization vector and the key the same way we did for encryption.
            Dim bytKey(15) As Byte
            bytKey(0) = 121
            bytKey(1) = 241
            bytKey(2) = 10
            bytKey(3) = 1
            bytKey(4) = 132
            bytKey(5) = 74
            bytKey(6) = 11
            bytKey(7) = 39
            bytKey(8) = 255
            bytKey(9) = 91
            bytKey(10) = 45
            bytKey(11) = 78
            bytKey(12) = 14
            bytKey(13) = 211
            bytKey(14) = 22
            bytKey(15) = 62
            Dim bytIV() As Byte = bytKey

            ' Now create a CryptoStream and pass it the encrypted data we're storing
            ' in a Memory Stream Object.
            Dim cspRM As New System.Security.Cryptography.RijndaelManaged
            Dim strPlaintext As String = String.Empty
            Dim bytCipherText() As Byte = Convert.FromBase64String(vstrStringToBeDecrypted)
            Dim lngStrLen As Long


            ' Applies the same 32-character adjustment as EncryptString128Bit. Both write the
            ' result back to the shared field, so whichever runs first fixes the length.
            lngStrLen = Len(strEncryptionKey)

            If lngStrLen >= 32 Then
                strEncryptionKey = Left(strEncryptionKey, 32)
            Else

                lngStrLen = Len(strEncryptionKey)
                Dim lngAddstring As Integer = 32 - lngStrLen
                strEncryptionKey = strEncryptionKey & StrDup(lngAddstring, "X")

            End If
            Dim bytKey1() As Byte = System.Text.Encoding.ASCII.GetBytes(strEncryptionKey.ToCharArray)
            ' bytTextIn gets Length + 1 elements, because a VB array bound is the last index.
            ' Plaintext is never longer than its ciphertext, so the text fits, and the unused tail
            ' stays zero.
            Dim bytTextIn(bytCipherText.Length) As Byte
            Dim XferMS As New IO.MemoryStream(bytCipherText)
            Dim ctStream As CryptoStream
            Try
                ' CreateDecryptor takes the key first and the IV second: bytKey1 is the 32-byte
                ' key and bytKey the 16-byte IV, the same pair the encryptor used.
                ctStream = New CryptoStream(XferMS, cspRM.CreateDecryptor(bytKey1, bytKey), System.Security.Cryptography.CryptoStreamMode.Read)
                ctStream.Read(bytTextIn, 0, bytTextIn.Length)
                ctStream.FlushFinalBlock()
                XferMS.Close()
                ctStream.Close()

            Catch
            End Try

            ' Example: 5 characters encrypt to 16 bytes, so the buffer holds 17. The first 5 are
            ' the text and the other 12 are zero, and stripping leaves the original 5 characters.
            Dim strReturn As String = StripNullCharacters(System.Text.Encoding.ASCII.GetString(bytTextIn))
            Return strReturn
        End Function

        ''' <summary>
        ''' Each search runs on the original argument, while the removal at the found position is
        ''' applied to the shortened copy. The loop ends when no null is found or the position
        ''' passes the end of the copy. A trailing run, as left by decryption, keeps matching at the
        ''' same position: "AB" plus two nulls finds position 3 and drops it, finds 3 again and
        ''' drops it, leaving "AB", and 3 then exceeds the length 2.
        ''' </summary>
        Public Function StripNullCharacters(ByVal vstrStringWithNulls As String) As String
            Dim intPosition As Integer
            Dim strStringWithOutNulls As String
            intPosition = 1
            strStringWithOutNulls = vstrStringWithNulls
            Do While intPosition > 0
                intPosition = InStr(intPosition, vstrStringWithNulls, vbNullChar)
                If intPosition > 0 Then
                    strStringWithOutNulls = Left$(strStringWithOutNulls, intPosition - 1) & Right$(strStringWithOutNulls, Len(strStringWithOutNulls) - intPosition)
                End If

                If intPosition > strStringWithOutNulls.Length Then
                    Exit Do
                End If
            Loop
            Return strStringWithOutNulls
        End Function

#End Region


#Region "EVTADOR"
        ''' <summary>
        ''' Reads EVTADORPREMIUM from its own database, filtering by Zip_Code when it is set and
        ''' then appending strCondition. strCondition follows WHERE 1 = 1 and any zip filter, so it
        ''' has to start with a connector or clause such as AND or ORDER BY. The DataSet is returned
        ''' after the branches, so an unknown connection type gives back an empty DataSet rather
        ''' than Nothing.
        ''' </summary>
        Public Function getEvtaDor(ByVal oEvtaDor As EvtaDor, Optional ByVal strCondition As String = "") As Object
            Dim oExc As Exception
            Dim oDS As New DataSet
            strSQL = " SELECT * FROM EVTADORPREMIUM "
            strSQL += " WHERE 1 = 1 "
            If oEvtaDor.Zip_Code <> "" Then
                strSQL += " AND ZIP_CODE =" & SqlQuote(oEvtaDor.Zip_Code)
            End If

            If strCondition <> "" Then
                ' strCondition is spliced in unchanged, with a space on each side.
                strSQL += " " & strCondition & " "
            End If

            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oDa As OdbcDataAdapter = Nothing
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(StrConnEvtaDorAccess)
                    Else
                        oConn = New OdbcConnection(StrConnEvtaDorMySQL)
                    End If
                    oDa = New OdbcDataAdapter(strSQL, oConn)
                    oConn.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDa.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDa.Dispose()
                    oConn.Dispose()
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oDA As SqlDataAdapter = Nothing
                Try
                    oCon = New SqlConnection(StrConnEvtaDorMsSQL)
                    oDA = New SqlDataAdapter(strSQL, oCon)
                    oCon.Close()
                    oDS.Locale = System.Globalization.CultureInfo.CurrentCulture
                    oDA.Fill(oDS)
                    oDS.Tables(0).Locale = System.Globalization.CultureInfo.CurrentCulture
                Catch oExc
                    Throw
                Finally
                    oDS.Dispose()
                    oDA.Dispose()
                    oCon.Dispose()
                End Try
            End If
            Return oDS
        End Function

        ''' <summary>
        ''' Bulk-loads a comma-separated file into EVTADORPREMIUM and returns the row count the
        ''' driver reports, or 1 in Demo mode. MySQL uses LOAD DATA LOCAL INFILE, which reads the
        ''' file from the machine running this code. MS SQL uses BULK INSERT, which opens the path
        ''' from the database server's side, so the path must be reachable there. Access has no
        ''' branch and yields Nothing. Both statements add rows to whatever the table already holds.
        ''' </summary>
        Public Function importEvtaDor(ByVal strFileName As String) As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                importEvtaDor = 1
                Return importEvtaDor
            End If

            If strConnType.ToLower = "mysql" Then
                strSQL = " LOAD DATA LOCAL INFILE " & SqlQuote(strFileName.Replace("\", "\\"))
                strSQL += " INTO TABLE EVTADORPREMIUM "
                strSQL += " FIELDS TERMINATED BY ',' "
                ' MySQL's own string escapes read '\r\n' as carriage return plus line feed. Each
                ' line must end that way and list its fields in the table's column order.
                strSQL += " LINES TERMINATED BY '\r\n';"
                Dim oConn As OdbcConnection
                Dim oCmd As OdbcCommand
                Dim intRecordAffected As Integer
                Try
                    oConn = New OdbcConnection(StrConnEvtaDorMySQL)
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    If oConn IsNot Nothing Then oConn.Close()
                    oConn = Nothing
                    oCmd = Nothing
                    intRecordAffected = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                ' Outside MySQL, SqlQuote leaves backslashes alone, so a Windows path reaches BULK
                ' INSERT as written, apart from any doubled quotes.
                strSQL = " BULK INSERT dbo.EVTADORPREMIUM FROM " & SqlQuote(strFileName)
                strSQL += " WITH "
                strSQL += " ( "
                strSQL += " FIELDTERMINATOR = ',', "
                strSQL += " ROWTERMINATOR = '\n' "
                strSQL += " ) "
                Dim oCon As SqlConnection
                Dim oCmd As SqlCommand
                Dim intRecordAffected As Integer
                Try
                    ' Connect Timeout=300 is appended directly to the configured string, so that
                    ' setting has to end with a semicolon for the extra pair to parse.
                    oCon = New SqlConnection(StrConnEvtaDorMsSQL & "Connect Timeout=300;")
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    ' A command timeout of 300 seconds gives a large file time to load.
                    oCmd.CommandTimeout = 300
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCon = Nothing
                    oCmd = Nothing
                    intRecordAffected = Nothing
                End Try

            End If

        End Function

        ''' <summary>
        ''' Empties EVTADORPREMIUM, with no WHERE clause, and returns how many rows were removed.
        ''' importEvtaDor only appends, so calling this first makes an import replace the table
        ''' rather than add to it.
        ''' </summary>
        Public Function deleteEvtaDor() As Object
            Dim oExc As Exception

            If HttpContext.Current.Application("Demo") = True Then
                deleteEvtaDor = 1
                Return deleteEvtaDor
            End If

            strSQL = " DELETE FROM EVTADORPREMIUM "

            If strConnType.ToLower = "access" Or strConnType.ToLower = "mysql" Then
                Dim oConn As OdbcConnection = Nothing
                Dim oCmd As OdbcCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    If strConnType.ToLower = "access" Then
                        oConn = New OdbcConnection(StrConnEvtaDorAccess)
                    Else
                        oConn = New OdbcConnection(StrConnEvtaDorMySQL)
                    End If
                    oConn.Open()
                    oCmd = New OdbcCommand(strSQL, oConn)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oConn.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oConn = Nothing
                    intRecordAffected = Nothing
                End Try
            ElseIf strConnType.ToLower = "mssql" Then
                Dim oCon As SqlConnection = Nothing
                Dim oCmd As SqlCommand = Nothing
                Dim intRecordAffected As Integer
                Try
                    oCon = New SqlConnection(StrConnEvtaDorMsSQL)
                    oCon.Open()
                    oCmd = New SqlCommand(strSQL, oCon)
                    intRecordAffected = oCmd.ExecuteNonQuery
                    oCon.Close()
                    Return intRecordAffected
                Catch oExc
                    Throw
                Finally
                    oCmd = Nothing
                    oCon = Nothing
                    intRecordAffected = Nothing
                End Try
            End If
        End Function

#End Region

#Region "Random generate password"

        ''' <summary>
        ''' Uses the default bounds, so the result has 8, 9 or 10 characters.
        ''' </summary>
        Public Shared Function Generate() As String

            Return Generate(DEFAULT_MIN_PASSWORD_LENGTH, _
                            DEFAULT_MAX_PASSWORD_LENGTH)
        End Function

        ''' <summary>
        ''' Minimum and maximum are equal, so no length is drawn at random. A length of 0 or less
        ''' returns Nothing.
        ''' </summary>
        Public Shared Function Generate(ByVal length As Integer) As String

            Return Generate(length, length)
        End Function

        ''' <summary>
        ''' Builds a password from the letter and digit groups, drawing from each group without
        ''' repeats until the group is used up, then refilling it. Returns Nothing when either bound
        ''' is not positive or when minLength exceeds maxLength.
        ''' </summary>
        Public Shared Function Generate(ByVal minLength As Integer, _
                                        ByVal maxLength As Integer) As String

            'Make sure that input parameters are valid.
            If minLength <= 0 Or maxLength <= 0 Or minLength > maxLength Then
                Return Nothing
            End If
            'Create a local array containing supported password characters
            'grouped by types. You can remove character groups from this
            'array, but doing so will weaken the password strength.
            Dim charGroups As Char()() = New Char()() {PASSWORD_CHARS_UCASE.ToCharArray(), _
                                                       PASSWORD_CHARS_NUMERIC.ToCharArray()}

            'Use this array to track the number of unused characters in each
            'character group.
            Dim charsLeftInGroup(charGroups.Length - 1) As Integer

            'Initially, all characters in each group are not used.
            Dim i As Integer
            For i = 0 To charsLeftInGroup.Length - 1
                charsLeftInGroup(i) = charGroups(i).Length
            Next i

            'Use this array to track (iterate through) unused character groups.
            Dim leftGroupsOrder() As Integer = New Integer(charGroups.Length - 1) {}

            'Initially, all character groups are not used.
            For i = 0 To leftGroupsOrder.Length - 1
                leftGroupsOrder(i) = i
            Next i

            'Because we cannot use the default randomizer, which is based on the
            'current time (it will produce the same "random" number within a 
            'second), we will use a random number generator to seed the
            'randomizer.

            'Use a 4-byte array to fill it with random bytes and convert it then
            'to an integer value.
            Dim randomBytes(3) As Byte

            'Generate 4 random bytes.
            Dim rng As RNGCryptoServiceProvider = New RNGCryptoServiceProvider()
            ' RNGCryptoServiceProvider supplies only these four seed bytes; the characters
            ' themselves come from System.Random. Masking the first byte with &H7F clears the sign
            ' bit, so the seed lies between 0 and 2147483647.
            rng.GetBytes(randomBytes)


            'Convert 4 bytes into a 32-bit integer value.
            Dim seed As Integer = (CInt(randomBytes(0) And &H7F) << 24 Or _
                                   CInt(randomBytes(1)) << 16 Or _
                                   CInt(randomBytes(2)) << 8 Or _
                                   randomBytes(3))

            'Now, this is real randomization.
            Dim random As Random = New Random(seed)

            'This array will hold password characters.
            Dim password As Char() = Nothing

            'Allocate appropriate memory for the password.
            If (minLength < maxLength) Then
                ' Random.Next excludes its upper bound, and New Char(n) has n + 1 elements. With
                ' bounds 8 and 10 the drawn bound is 7, 8 or 9, so the length is 8, 9 or 10.
                password = New Char(random.Next(minLength - 1, maxLength)) {}
            Else
                password = New Char(minLength - 1) {}
            End If

            'Index of the next character to be added to password.
            Dim nextCharIdx As Integer

            'Index of the next character group to be processed.
            Dim nextGroupIdx As Integer

            'Index which will be used to track not processed character groups.
            Dim nextLeftGroupsOrderIdx As Integer

            'Index of the last non-processed character in a group.
            Dim lastCharIdx As Integer

            'Index of the last non-processed group.
            Dim lastLeftGroupsOrderIdx As Integer = leftGroupsOrder.Length - 1

            'Generate password characters one at a time.
            For i = 0 To password.Length - 1

                'If only one character group remained unprocessed, process it;
                'otherwise, pick a random character group from the unprocessed
                'group list. To allow a special character to appear in the
                'first position, increment the second parameter of the Next
                'function call by one, i.e. lastLeftGroupsOrderIdx + 1.
                If (lastLeftGroupsOrderIdx = 0) Then
                    nextLeftGroupsOrderIdx = 0
                Else
                    ' With the two groups here, lastLeftGroupsOrderIdx is 1 on the first pick of
                    ' each pair, and Next(0, 1) always returns 0. The first character is therefore
                    ' always a letter, and each pair of positions, 0 and 1, 2 and 3, and so on,
                    ' holds one letter and one digit.
                    nextLeftGroupsOrderIdx = random.Next(0, lastLeftGroupsOrderIdx)
                End If

                'Get the actual index of the character group, from which we will
                'pick the next character.
                nextGroupIdx = leftGroupsOrder(nextLeftGroupsOrderIdx)

                'Get the index of the last unprocessed characters in this group.
                lastCharIdx = charsLeftInGroup(nextGroupIdx) - 1

                'If only one unprocessed character is left, pick it; otherwise,
                'get a random character from the unused character list.
                If (lastCharIdx = 0) Then
                    nextCharIdx = 0
                Else
                    ' Next(0, lastCharIdx + 1) can return any still-unused slot from 0 to
                    ' lastCharIdx. Example: the digit group has 8 characters, so the first digit
                    ' is drawn from 8, the next from 7, and after the eighth the group refills; no
                    ' digit repeats within 8 digit picks.
                    nextCharIdx = random.Next(0, lastCharIdx + 1)
                End If

                'Add this character to the password.
                password(i) = charGroups(nextGroupIdx)(nextCharIdx)

                'If we processed the last character in this group, start over.
                If (lastCharIdx = 0) Then
                    ' Refilling only resets the count. The order left by earlier swaps stays in
                    ' the array, and every slot becomes eligible again.
                    charsLeftInGroup(nextGroupIdx) = charGroups(nextGroupIdx).Length

                Else
                    'There are more unprocessed characters left.
                    'Swap processed character with the last unprocessed character
                    'so that we don't pick it until we process all characters in
                    'this group.
                    If (lastCharIdx <> nextCharIdx) Then
                        ' Moving the chosen character into the last live slot and then shrinking
                        ' the count keeps all unused characters in positions 0 to count - 1.
                        Dim temp As Char = charGroups(nextGroupIdx)(lastCharIdx)
                        charGroups(nextGroupIdx)(lastCharIdx) = _
                            charGroups(nextGroupIdx)(nextCharIdx)
                        charGroups(nextGroupIdx)(nextCharIdx) = temp

                    End If
                    'Decrement the number of unprocessed characters in
                    'this group.
                    charsLeftInGroup(nextGroupIdx) -= 1

                End If

                'If we processed the last group, start all over.
                If (lastLeftGroupsOrderIdx = 0) Then
                    ' The group list resets once its last unused group is taken, which with two
                    ' groups happens after every second character.
                    lastLeftGroupsOrderIdx = leftGroupsOrder.Length - 1
                Else
                    'There are more unprocessed groups left.
                    'Swap processed group with the last unprocessed group
                    'so that we don't pick it until we process all groups.
                    If (lastLeftGroupsOrderIdx <> nextLeftGroupsOrderIdx) Then

                        ' The same swap-and-shrink step as for characters, applied to group
                        ' indexes.
                        Dim temp As Integer = leftGroupsOrder(lastLeftGroupsOrderIdx)
                        leftGroupsOrder(lastLeftGroupsOrderIdx) = _
                            leftGroupsOrder(nextLeftGroupsOrderIdx)
                        leftGroupsOrder(nextLeftGroupsOrderIdx) = temp

                    End If
                    'Decrement the number of unprocessed groups.
                    lastLeftGroupsOrderIdx -= 1
                End If
            Next i

            'Convert password characters into a string and return the result.
            Return New String(password)

        End Function

#End Region

#Region "post http request"
        ''' <summary>
        ''' Posts Params as a UTF-8 form body and returns the response text. Params is sent
        ''' unchanged, so it must already be URL-encoded name=value pairs joined by &amp;. Passing
        ''' one CookieContainer to successive calls carries session cookies from one request to the
        ''' next. A non-success status makes GetResponse throw a WebException.
        ''' </summary>
        Function httpPOST(ByVal URL As String, ByVal Params As String, ByVal cookies As CookieContainer) As Object

            Dim req As HttpWebRequest = WebRequest.Create(URL)

            Dim postArray = System.Text.Encoding.UTF8.GetBytes(Params)

            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            ' ContentLength is the UTF-8 byte count, which exceeds the character count when Params
            ' holds non-ASCII text.
            req.ContentLength = postArray.Length
            req.CookieContainer = cookies
            Dim post As System.IO.Stream = req.GetRequestStream()
            post.Write(postArray, 0, postArray.Length)

            Using Response As HttpWebResponse = req.GetResponse, responseContent As New StreamReader(Response.GetResponseStream)
                post.Close()
                Return responseContent.ReadToEnd
            End Using
        End Function

        ''' <summary>
        ''' Issues a GET with the given cookie container and returns the whole response body as a
        ''' string. As in httpPOST, an error status surfaces as a WebException.
        ''' </summary>
        Private Function httpGET(ByVal URL As String, ByVal cookies As CookieContainer) As Object
            Dim req As HttpWebRequest = WebRequest.Create(URL)

            req.Method = "GET"
            req.CookieContainer = cookies
            Using Response As HttpWebResponse = req.GetResponse, responseContent As New StreamReader(Response.GetResponseStream)
                Return responseContent.ReadToEnd
            End Using
        End Function
#End Region

#Region "Registration key"
        Public Shared Function CheckRegistrationKey() As Boolean
            Dim strLicenseText As String = ""
            Dim checkLine As StreamReader
            Dim Line As String
            Dim aryLicense() As String
            Try
                If strLicenseKey = "" Then
                    Return False
                End If
                If Not (System.IO.File.Exists(strLicenseKey)) Then
                    ' The second lookup resolves a relative setting against the application base
                    ' directory. On success the shared field keeps the full path for later calls.
                    If System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & strLicenseKey) Then
                        strLicenseKey = AppDomain.CurrentDomain.BaseDirectory & strLicenseKey
                    Else
                        Return False
                    End If
                End If
                checkLine = New StreamReader(strLicenseKey)

                Do
                    Line = checkLine.ReadLine
                    If Not Line Is Nothing Then
                        ' Semicolons inside a line become spaces, so ';' can serve as the line
                        ' separator for the split below. A blank line still adds an empty entry
                        ' and so changes the count.
                        Line = Line.Replace(";", " ")
                        strLicenseText += Line & ";"
                    End If

                Loop Until Line Is Nothing

                checkLine.Close()

                If strLicenseText = "" Then
                    Return False
                End If

                Dim temp As String

                ' Drops the ';' added after the last line. Example: lines A and K become "A;K;",
                ' then "A;K", which splits into two entries.
                temp = strLicenseText.Substring(0, strLicenseText.Length - 1)

                aryLicense = temp.Split(";"c)
                ' And evaluates both sides, and the test is true only when the count is neither 2
                ' nor 3.
                If aryLicense.Length <> 2 And aryLicense.Length <> 3 Then
                    Return False
                End If
                If aryLicense.Length = 2 Then
                    If aryLicense(1) = GenerateKey(aryLicense(0)) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
                If aryLicense.Length = 3 Then
                    ' The first two lines are concatenated with nothing between them before
                    ' hashing.
                    If aryLicense(2) = GenerateKey(aryLicense(0) + aryLicense(1)) Then
                        Return True
                    Else
                        Return False
                    End If
                End If

            Catch
                ' Read errors and any other exception end in False, so the result does not
                ' distinguish a wrong key from an unreadable file.
                Return False

            Finally
                checkLine = Nothing
                Line = Nothing
                aryLicense = Nothing
                strLicenseText = Nothing

            End Try
        End Function

        ''' <summary>
        ''' Derives a 19-character key from the text. The text plus the fixed suffix in strSecretKey
        ''' is encoded as UTF-16, two bytes per character, and hashed with SHA-1. BitConverter then
        ''' writes the hash as 40 uppercase hex digits, whose dashes are removed. Only the first 16
        ''' digits are kept, in four groups of four joined by '-', as XXXX-XXXX-XXXX-XXXX.
        ''' </summary>
        Private Shared Function GenerateKey(ByVal cleanString As String) As String
            Dim strSecretKey As String = "LICENSE_SECRET_PLACEHOLDER"
            Dim clearBytes As Byte() = New UnicodeEncoding().GetBytes(cleanString + strSecretKey)
            Dim hashedBytes As Byte() = CryptoConfig.CreateFromName("SHA1").ComputeHash(clearBytes)
            Dim hashedString As String = BitConverter.ToString(hashedBytes).Replace("-", "")
            Dim strRet As String = String.Concat( _
                hashedString.Substring(0, 4), _
                "-", hashedString.Substring(4, 4), _
                "-", hashedString.Substring(8, 4), _
                "-", hashedString.Substring(12, 4))
            strSecretKey = Nothing
            clearBytes = Nothing
            hashedBytes = Nothing
            hashedString = Nothing

            Return strRet
        End Function
#End Region

    End Class
End Namespace
