' Copies a SQLite database file into an in-memory database and answers read-only lookups against
' that copy: vehicle type and equipment codes by hsn/tsn, localized names, notification texts and
' properties. ClientDatabase opens the file, first without and then with a password, copies it
' into memory, builds indexes and applies a language order. Every read then goes through
' dbReadDataTable, which logs the caller and reports failures in a message box instead of
' throwing. The main lookup, getVehicleDataByHsnTsn, fills instance filter lists through
' GetDistinctAvVector and getDistinctAvCodeList. GetRescueSheetVehicleList then narrows those rows
' and queries zuordnung through getFinalList. Each result row gets its names through GetHaupValue
' and GetAvValues. Because the filter lists live in fields and some methods modify or read what
' others wrote, call order matters.
Imports System.Data.SQLite
Imports dorsario.exceptions
Imports dorsario.DorsarioSettings
Imports dorsario.utility
Imports dorsario.Entities
Imports System.ServiceModel
Imports System.Windows.Forms

Friend Module Database

    ''' <summary>
    ''' Static entry point that forwards to a ClientDatabase passed in by the caller and holds no
    ''' state of its own.
    ''' </summary>
    Public Class DatabaseHandler


        ''' <summary>
        ''' Gives the distinct hst codes listed for the hsn/tsn pair, or an empty set when there is
        ''' no match or the query fails.
        ''' </summary>
        Public Shared Function getHstListFromHsnTsn(ByVal uDatabase As ClientDatabase, ByVal uHsnTsn As HsnTsn) As HashSet(Of Integer)
            Return uDatabase.getDistinctHstFromHstForHsnTsn(uHsnTsn)
        End Function

    End Class


    ''' <summary>
    ''' Owns the in-memory copy of the database. Its fields carry filter lists from one query method
    ''' to the next, so results depend on which fill method ran last.
    ''' </summary>
    Public Class ClientDatabase
        ''' <summary>
        ''' Every read goes through this connection. It is Nothing until connectToDb runs. Closing
        ''' it discards all copied data.
        ''' </summary>
        Private mClientDbMemoryConnection As SQLiteConnection
        ''' <summary>
        ''' Open only while the file is copied into memory, and closed right after in connectToDb.
        ''' </summary>
        Private mClientDbFileConnection As SQLiteConnection
        ''' <summary>
        ''' These three fields are shared scratch objects of both dbReadDataTable overloads. Each
        ''' call assigns a new DataTable to mResult, so a table returned by an earlier call is not
        ''' overwritten.
        ''' </summary>
        Private mSQLcommand As SQLiteCommand
        Private mResult As DataTable
        Private mSQLreader As SQLiteDataReader
        ''' <summary>
        ''' Filled row by row by getVehicleListBasedOnHsnTsn, together with the hst, ht and ut lists
        ''' below, and read as IN lists by getAvCodeList.
        ''' </summary>
        Private mFzaCodeFilterList As List(Of Integer) = Nothing
        Private mHstCodeFilterList As List(Of Integer) = Nothing
        Private mHtCodeFilterList As List(Of Integer) = Nothing
        Private mUtCodeFilterList As List(Of Integer) = Nothing
        ''' <summary>
        ''' Written by GetDistinctAvVector and by getVehicleListBasedOnHsnTsn, so the later call
        ''' wins. It holds the single placeholder "0" when no vector was found.
        ''' </summary>
        Private mAvVectorFilterList As List(Of String) = Nothing
        ''' <summary>
        ''' These code lists are filled by getDistinctAvCodeList or getAvCodeList from one result
        ''' row per index, so entry i of each list belongs to the same row. lfnrFilterList is filled
        ''' only by getAvCodeList.
        ''' </summary>
        Private motorAvCodeFilterList As List(Of Integer) = Nothing
        Private karosserieCodeFilterList As List(Of Integer) = Nothing
        Private av1CodeFilterList As List(Of Integer) = Nothing
        Private av2CodeFilterList As List(Of Integer) = Nothing
        Private lfnrFilterList As List(Of Integer) = Nothing
        ''' <summary>
        ''' Remembers the hsn/tsn of the last getDistinctAvCodeList or getAvCodeList call.
        ''' </summary>
        Private mHsnTsn As HsnTsn = Nothing
        ''' <summary>
        ''' Set by fillUtFilter. When nothing matched it holds the single code 0, so the "utCode in
        ''' (...)" lists built from it are never empty.
        ''' </summary>
        Private mUtFilterList As HashSet(Of Integer) = Nothing
        ''' <summary>
        ''' Naming classes in the benennung table for fza, hst, ht and av names. They are passed as
        ''' strings to GetHaupValue and GetAvValues, and GetHaupValue compares against
        ''' benennungsklasseHt to choose the haupttyp-based lookup. As Shared fields, a change
        ''' affects every instance.
        ''' </summary>
        Friend Shared benennungsklasseFza As Integer = 31
        Friend Shared benennungsklasseHst As Integer = 41
        Friend Shared benennungsklasseHt As Integer = 42
        Friend Shared benennungsklasseAv As Integer = 27

        ''' <summary>
        ''' Opens the file without a password first. If that throws for any reason, connectToDb
        ''' is called again with isEncrypted set, and makes the memory copy anew. An exception from
        ''' the second call reaches the caller.
        ''' </summary>
        Public Sub New(ByVal uDbFileName As String, ByVal uLanguageOrder As LanguageList, Optional ByVal uForceReconnect As Boolean = False)
            Dim isEncrypted As Boolean = False
            Try
                connectToDb(uDbFileName, uLanguageOrder, uForceReconnect, isEncrypted)
            Catch ex As Exception
                isEncrypted = True
                ' uForceReconnect must be True here because the failed first attempt has already
                ' assigned a memory connection. Without it, connectToDb would find that connection
                ' and skip the copy.
                connectToDb(uDbFileName, uLanguageOrder, True, isEncrypted)
            End Try
        End Sub

        ''' <summary>
        ''' Builds the in-memory copy unless one already exists and no reconnect is forced. In that
        ''' case the file name and language order are ignored. Steps run in order: close the old
        ''' copy, open an empty memory database, copy the whole file into it, index it, and apply
        ''' the language order. Any exception from opening or copying reaches the caller.
        ''' </summary>
        Public Sub connectToDb(ByVal uDbFileName As String, ByVal uLanguageOrder As LanguageList, Optional ByVal uForceReconnect As Boolean = False, Optional ByVal isEncrypted As Boolean = False)
            If mClientDbMemoryConnection Is Nothing Or uForceReconnect Then
                closeConnection()
                ' ":memory:" gives a private database that lives only as long as this connection
                ' stays open.
                mClientDbMemoryConnection = New SQLiteConnection("Data Source=:memory:;UseUTF8Encoding=True;Synchronous=Normal;Journal Mode=Off;Read Only=False;Version=3;New=False;Cache Size=10000;Page Size=4096;journal_mode=OFF")
                mClientDbMemoryConnection.Open()
                ' Used only when isEncrypted is set, that is, on the constructor's second attempt.
                Dim vPassword As String = "<sqlite-password>"
                ' Read Only keeps the file unchanged through this connection. Writes go through
                ' dbWrite with its own connection.
                mClientDbFileConnection = New SQLiteConnection("Data Source=" & uDbFileName & ";UseUTF8Encoding=True;Synchronous=Normal;Journal Mode=Off;Read Only=True;Version=3;New=False;Cache Size=10000;Page Size=4096;journal_mode=OFF")
                If isEncrypted Then
                    ' The password has to be set before Open, because the connection uses it when
                    ' the file is opened.
                    mClientDbFileConnection.SetPassword(vPassword)
                End If
                Try
                    mClientDbFileConnection.Open()
                    ' BackupDatabase copies the file's main schema into the memory database's main
                    ' schema. -1 copies all pages in one step, with no progress callback. Finally
                    ' closes the file connection even when Open or the copy throws, and the
                    ' exception still propagates.
                    mClientDbFileConnection.BackupDatabase(mClientDbMemoryConnection, "main", "main", -1, Nothing, 0)
                Finally
                    mClientDbFileConnection.Close()
                End Try
                ' These indexes exist only in the memory copy. IF NOT EXISTS skips any that came
                ' over from the file, and all of them are rebuilt after each reconnect.
                Using vClientDbMemoryCommand As System.Data.Common.DbCommand = mClientDbMemoryConnection.CreateCommand
                    ' Serves the fzaCode/hstCode/htCode subquery in GetHaupValue.
                    vClientDbMemoryCommand.CommandText = "create INDEX IF NOT EXISTS idx_haupttyp on haupttyp(fzaCode, hstCode, htCode);"
                    vClientDbMemoryCommand.ExecuteNonQuery()
                    ' The leading columns match the fza/hst/ht filters used in getFinalList and
                    ' getDistinctAvCodeList.
                    vClientDbMemoryCommand.CommandText = "CREATE INDEX IF NOT EXISTS idx_zuordnung ON zuordnung(fzaCode,hstCode,htCode,utCode,motorAvCode,karosserieAvCode,sonstigeAv1Code,sonstigeAv2Code,lfnr);"
                    vClientDbMemoryCommand.ExecuteNonQuery()
                    ' Every hsn/tsn lookup in this class filters utvHsnTsn by these two columns.
                    vClientDbMemoryCommand.CommandText = "CREATE INDEX IF NOT EXISTS idx_utvAvHsnTsn ON utvHsnTsn(hsn,tsn);"
                    vClientDbMemoryCommand.ExecuteNonQuery()
                    vClientDbMemoryCommand.CommandText = "CREATE INDEX IF NOT EXISTS idx_utvAv ON utvAv(hstCode,fzaCode,htCode,utCode,utvCode);"
                    vClientDbMemoryCommand.ExecuteNonQuery()
                    ' Matches the benennungsklasse, codeWert and language filters of
                    ' getAllOthersAvText, GetHaupValue and GetAvValues.
                    vClientDbMemoryCommand.CommandText = "create INDEX IF NOT EXISTS idx_benennung on benennung(benennungsKlasse, codeWert, langIsoCodeID);"
                    vClientDbMemoryCommand.ExecuteNonQuery()
                    ' The order is written into the memory copy only, so it is lost on reconnect
                    ' and set again from the argument passed then.
                    changeLanguageOrder(uLanguageOrder)
                End Using
            End If
        End Sub


        ''' <summary>
        ''' Writes position + 1 into langOrder for each listed code, so {"de","en"} gives de=1
        ''' and en=2. getAllOthersAvText picks the lowest langOrder. Codes not in the list keep their
        ''' previous value, unknown codes update no row, and a code listed twice ends with its
        ''' later position. Nothing or an empty list leaves the table untouched.
        ''' </summary>
        Public Sub changeLanguageOrder(ByVal uLanguageOrder As LanguageList)
            If uLanguageOrder.lang Is Nothing Then
                Exit Sub
            End If
            If uLanguageOrder.lang.Length = 0 Then
                Exit Sub
            End If
            Using vClientDbMemoryCommand As System.Data.Common.DbCommand = mClientDbMemoryConnection.CreateCommand
                ' A single parameter object is bound once, and only its Value changes on each
                ' pass. The position number goes into the SQL text as an integer.
                Dim vLangIsoCodeParameter As System.Data.Common.DbParameter = vClientDbMemoryCommand.CreateParameter()
                vLangIsoCodeParameter.ParameterName = "@langIsoCode"
                vClientDbMemoryCommand.Parameters.Add(vLangIsoCodeParameter)
                For vIndex As Integer = 0 To uLanguageOrder.lang.Length - 1
                    vLangIsoCodeParameter.Value = uLanguageOrder.lang(vIndex)
                    vClientDbMemoryCommand.CommandText = "update language set langOrder = " & vIndex + 1 & " where langIsoCode=@langIsoCode;"
                    vClientDbMemoryCommand.ExecuteNonQuery()
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Closing the memory connection discards the copied data, and errors while closing are
        ''' ignored. The field keeps the closed object, so a later connectToDb rebuilds only when
        ''' forced.
        ''' </summary>
        Public Sub closeConnection()
            If mClientDbMemoryConnection IsNot Nothing Then
                Try
                    mClientDbMemoryConnection.Close()
                Catch ex As Exception

                End Try
            End If
        End Sub

        ''' <summary>
        ''' Runs raw SQL on the memory copy and returns every row. A failure is shown in a message
        ''' box and not thrown, so callers get an empty table, or the rows loaded before the error,
        ''' and must treat an empty result as possible failure. The calling method's name and the
        ''' row count are logged.
        ''' </summary>
        Public Function dbReadDataTable(ByVal sql As String) As DataTable
            mResult = New DataTable
            ' Frame 1 is the direct caller, so when the private overload is used from a helper,
            ' the helper's name is logged.
            Dim vStack = New System.Diagnostics.StackTrace()
            ' Fifty spaces of padding let Substring(0, 40) work for short names:
            ' "getLanguageOrder" (16 characters) is padded to a 40-character column. Longer names
            ' are cut at 40.
            Dim vMethodName As String = vStack.GetFrame(1).GetMethod.Name & "                                                  "
            Util.writeToLog(Util.logMessageAction.SQL, vMethodName.Substring(0, 40) & "   " & sql)
            Try
                mSQLcommand = mClientDbMemoryConnection.CreateCommand
                mSQLcommand.CommandText = sql
                mSQLreader = mSQLcommand.ExecuteReader
                ' Load reads all rows and takes its columns from the reader, so callers index
                ' columns by the names or positions in their SELECT.
                mResult.Load(mSQLreader)
            Catch ex As Exception
                ' The error goes to the user through DatabaseException instead of up the call
                ' stack. Code after the call keeps running with the table as it is.
                Dim excp = New DatabaseException(ex.ToString)
                excp.showMessage(MsgBoxStyle.Exclamation, False)
            Finally
                ' Runs on success and on failure so the reader and command do not stay open.
                If mSQLreader IsNot Nothing Then mSQLreader.Close()
                If mSQLcommand IsNot Nothing Then mSQLcommand.Dispose()
            End Try

            Util.writeToLog(Util.logMessageAction.SQL, vMethodName.Substring(0, 40) & "   " & "Elements: " & mResult.Rows.Count)

            Return mResult
        End Function

        ''' <summary>
        ''' Same flow as the public overload, but with bound parameters. Every name used in the SQL
        ''' must have a matching SQLiteParameter, and callers build fresh parameter objects for each
        ''' call.
        ''' </summary>
        Private Function dbReadDataTable(ByVal sql As String, ByVal ParamArray uParameters() As SQLiteParameter) As DataTable
            mResult = New DataTable
            Dim vStack = New System.Diagnostics.StackTrace()
            Dim vMethodName As String = vStack.GetFrame(1).GetMethod.Name & "                                                  "
            Util.writeToLog(Util.logMessageAction.SQL, vMethodName.Substring(0, 40) & "   " & sql)
            Try
                mSQLcommand = mClientDbMemoryConnection.CreateCommand
                mSQLcommand.CommandText = sql
                mSQLcommand.Parameters.AddRange(uParameters)
                mSQLreader = mSQLcommand.ExecuteReader
                mResult.Load(mSQLreader)
            Catch ex As Exception
                Dim excp = New DatabaseException(ex.ToString)
                excp.showMessage(MsgBoxStyle.Exclamation, False)
            Finally
                If mSQLreader IsNot Nothing Then mSQLreader.Close()
                If mSQLcommand IsNot Nothing Then mSQLcommand.Dispose()
            End Try

            Util.writeToLog(Util.logMessageAction.SQL, vMethodName.Substring(0, 40) & "   " & "Elements: " & mResult.Rows.Count)

            Return mResult
        End Function

        ''' <summary>
        ''' Returns the value of one property row. The key is turned into text for binding. Because
        ''' of limit 1 the row count is 0 or 1, and 0, which also results from a failed query,
        ''' throws with the key in the message.
        ''' </summary>
        Public Function getDatabaseProperty(ByRef uPropertyKey As Object) As String
            Dim vResult As DataTable = dbReadDataTable("SELECT value FROM property where key= @key limit 1", New SQLiteParameter("@key", Convert.ToString(uPropertyKey)))
            If vResult.Rows.Count <> 1 Then
                Throw New Exception("Property Schlüssel '" & uPropertyKey & "' fehlt in der lokalen Datenbanktabelle ""property""!")
            End If
            Return CType(vResult.Rows(0)(0), String)
        End Function

        ''' <summary>
        ''' Writes to the database file through its own connection, not to the in-memory copy.
        ''' An open ClientDatabase sees the change only after a forced reconnect. Failures are
        ''' only logged, and the caller is not told; the connection is closed either way.
        ''' </summary>
        Public Shared Sub dbWrite(ByVal sql As String, ByVal databaseFilename As String)
            Util.writeToLog(Util.logMessageAction.ENTER, "SQL-Statement=" & vbNewLine & "    " & sql)

            Dim vClientDbFileCommand As SQLiteCommand
            Dim vClientDbFileConnection As New SQLiteConnection()
            Try
                vClientDbFileConnection.ConnectionString = "Data Source=" & databaseFilename & ";UseUTF8Encoding=True;Synchronous=Normal;Journal Mode=Off;Version=3;New=False"
                Util.writeToLog(Util.logMessageAction.LOG, "SQL-ConnectionString=" & vbNewLine & "    " & vClientDbFileConnection.ConnectionString)
                vClientDbFileConnection.Open()
                vClientDbFileCommand = vClientDbFileConnection.CreateCommand
                vClientDbFileCommand.CommandText = sql
                vClientDbFileCommand.ExecuteNonQuery()
            Catch ex As Exception
                Util.writeToLog(Util.logMessageAction.EXCEPTION, vbNewLine & ex.StackTrace)
            Finally
                ' The command is still Nothing when the connection string or Open fails, hence the
                ' check before Dispose.
                If vClientDbFileCommand IsNot Nothing Then vClientDbFileCommand.Dispose()
                vClientDbFileConnection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Gives the default language order for culture 'de', sorted by languageOrder. When no 'de'
        ''' rows exist it falls back to the second query's rows, and it returns an empty list when
        ''' that finds none too.
        ''' </summary>
        Friend Function getLanguageOrder() As List(Of dataLanguage)
            Dim vLanguageList As New List(Of dataLanguage)
            Dim vSql As String
            Dim vResult As DataTable
            vSql = "select languageIsoCode from defaultLangOrder z where cultureIsoCode = 'de' order by languageOrder asc;"
            vResult = dbReadDataTable(vSql)
            If vResult.Rows.Count = 0 Then
                vSql = "select languageIsoCode from defaultLangOrder z where cultureIsoCode = '' order by languageOrder asc;"
                vResult = dbReadDataTable(vSql)
            End If
            For Each row In vResult.Rows
                vLanguageList.Add(New dataLanguage(CType(row(0), String)))
            Next
            Return vLanguageList
        End Function

        ''' <summary>
        ''' Returns, as a one-column table, the hst codes listed for the hsn/tsn that have no row in
        ''' zuordnung at all. The correlated count(*) = 0 test picks them.
        ''' </summary>
        Friend Function getMissingHstFromHstForHsnTsn(ByVal uHsnTsn As HsnTsn) As DataTable
            Return dbReadDataTable("select distinct utvHsnTsn.hstCode" & _
                                   " from utvHsnTsn " & _
                                   " WHERE utvHsnTsn.hsn=@hsn  " & _
                                   " AND utvHsnTsn.tsn=@tsn  " & _
                                   " AND (select count(*) from zuordnung z where z.hstCode=utvHsnTsn.hstCode) = 0", _
                                   New SQLiteParameter("@hsn", uHsnTsn.hsn), New SQLiteParameter("@tsn", uHsnTsn.tsn))
        End Function

        ''' <summary>
        ''' Builds a set from the distinct hst codes for the hsn/tsn. A failed query yields an empty
        ''' set, like a pair with no match.
        ''' </summary>
        Friend Function getDistinctHstFromHstForHsnTsn(ByVal uHsnTsn As HsnTsn) As HashSet(Of Integer)
            Dim vDataTable As DataTable
            Dim vHstRow As DataRow
            Dim vResultList As New HashSet(Of Integer)
            vDataTable = dbReadDataTable("select distinct hstCode from utvHsnTsn where hsn=@hsn and tsn=@tsn", New SQLiteParameter("@hsn", uHsnTsn.hsn), New SQLiteParameter("@tsn", uHsnTsn.tsn))
            If vDataTable.Rows.Count > 0 Then
                For Each vHstRow In vDataTable.Rows
                    vResultList.Add(CType(vHstRow(0), Integer))
                Next
            End If
            Return vResultList
        End Function

        ''' <summary>
        ''' Returns the name of the av code -1 in the language with the lowest langOrder. Because
        ''' changeLanguageOrder sets langOrder, the configured order decides the language. With
        ''' LIMIT 1 the loop runs at most once, and the result is empty when no row exists.
        ''' </summary>
        Friend Function getAllOthersAvText() As String
            Dim vDataTable As DataTable
            Dim ltext As String = ""
            Dim vTextRow As Object
            Dim strsql As String = _
            "select b1.text from benennung b1, language l" & _
            " where b1.benennungsklasse=" & benennungsklasseAv & " And b1.codewert=" & -1 & _
            " And b1.langIsoCodeID=l.ID" & _
            " order by l.langOrder asc LIMIT 1  "

            vDataTable = dbReadDataTable(strsql)
            If vDataTable.Rows.Count > 0 Then
                For Each vTextRow In vDataTable.Rows
                    ltext = CType(vTextRow(0), String)
                Next
            End If
            Return ltext

        End Function

        ''' <summary>
        ''' Fetches the notification text with key "warning" for one language code. When several
        ''' rows match, the loop keeps the last one in result order. The result is an empty string
        ''' when none exist.
        ''' </summary>
        Friend Function getWarningText(ByVal rescueCardLanguageCode As String) As String
            Dim vDataTable As DataTable
            Dim ltext As String = ""
            Dim vTextRow As Object
            Dim lkey As String = "warning"
            Dim strsql As String = _
            "select n1.text from notifications n1" & _
            " where n1.languageCode=@languageCode And n1.key='" & lkey & "'"

            vDataTable = dbReadDataTable(strsql, New SQLiteParameter("@languageCode", rescueCardLanguageCode))
            If vDataTable.Rows.Count > 0 Then
                For Each vTextRow In vDataTable.Rows
                    ltext = CType(vTextRow(0), String)
                Next
            End If
            Return ltext

        End Function

        ''' <summary>
        ''' Reads one property value by a fixed key. Unlike getDatabaseProperty, a missing key gives
        ''' an empty string instead of an exception, and with duplicate keys the last row wins.
        ''' </summary>
        Friend Function getPdfPassword() As String
            Dim vDataTable As DataTable
            Dim lPassword As String = ""
            Dim vKey = "rdbdata.pdfpwd"
            Dim strsql As String = _
            "select p1.value from property p1" & _
            " where p1.key='" & vKey & "'"

            vDataTable = dbReadDataTable(strsql)
            If vDataTable.Rows.Count > 0 Then
                For Each vText In vDataTable.Rows
                    lPassword = CType(vText(0), String)
                Next
            End If
            Return lPassword

        End Function

        ''' <summary>
        ''' Returns every vehicleLabelDetails text for the language, sorted by labelOrder, as raw
        ''' column values in an ArrayList. The list is empty when none exist.
        ''' </summary>
        Friend Function getvehicleLabels(ByVal rescueCardLanguageCode As String) As ArrayList
            Dim vDataTable As DataTable
            Dim strsql As String
            Dim vLabelList As New ArrayList

            Dim lkey As String = "vehicleLabelDetails"
            strsql = _
            "select n1.text from notifications n1" & _
            " where n1.languageCode=@languageCode And n1.key='" & lkey & "' order by n1.labelOrder asc"

            vDataTable = dbReadDataTable(strsql, New SQLiteParameter("@languageCode", rescueCardLanguageCode))
            If vDataTable.Rows.Count > 0 Then
                For Each vText In vDataTable.Rows
                    vLabelList.Add(vText(0))
                Next
            End If
            Return vLabelList

        End Function

        ''' <summary>
        ''' German additionalText notification. The language code is fixed in the SQL, the last
        ''' matching row wins, and the result is empty when none exists.
        ''' </summary>
        Friend Function getadditionalTextDe() As String
            Dim vDataTable As DataTable
            Dim lAdtext As String = ""
            Dim lkey As String = "additionalText"
            Dim strsql As String = _
            "select n1.text from notifications n1" & _
            " where n1.languageCode='de' And n1.key='" & lkey & "'"

            vDataTable = dbReadDataTable(strsql)
            If vDataTable.Rows.Count > 0 Then
                For Each vText In vDataTable.Rows
                    lAdtext = CType(vText(0), String)
                Next
            End If
            Return lAdtext

        End Function

        ''' <summary>
        ''' English counterpart of getadditionalTextDe, with the same last-row and empty-string
        ''' rules.
        ''' </summary>
        Friend Function getadditionalTextEn() As String
            Dim vDataTable As DataTable
            Dim lAdtext As String = ""
            Dim lkey As String = "additionalText"
            Dim strsql As String = _
            "select n1.text from notifications n1" & _
            " where n1.languageCode='en' And n1.key='" & lkey & "'"

            vDataTable = dbReadDataTable(strsql)
            If vDataTable.Rows.Count > 0 Then
                For Each vText In vDataTable.Rows
                    lAdtext = CType(vText(0), String)
                Next
            End If
            Return lAdtext

        End Function

        ''' <summary>
        ''' Notification text for key cleanUpTextError in the given language. The last matching row
        ''' wins, and the result is empty when none exists.
        ''' </summary>
        Friend Function getCleanDataErrorText(ByVal rescueCardLanguageCode As String) As String
            Dim vDataTable As DataTable
            Dim ltext As String = ""
            Dim vTextRow As Object
            Dim lkey As String = "cleanUpTextError"
            Dim strsql As String = _
            "select n1.text from notifications n1" & _
            " where n1.languageCode=@languageCode And n1.key='" & lkey & "'"

            vDataTable = dbReadDataTable(strsql, New SQLiteParameter("@languageCode", rescueCardLanguageCode))
            If vDataTable.Rows.Count > 0 Then
                For Each vTextRow In vDataTable.Rows
                    ltext = CType(vTextRow(0), String)
                Next
            End If
            Return ltext

        End Function

        ''' <summary>
        ''' Notification text for key cleanUpTextSuccess. It follows the same lookup and fallback
        ''' rules as getCleanDataErrorText.
        ''' </summary>
        Friend Function getCleanDataSuccessText(ByVal rescueCardLanguageCode As String) As String
            Dim vDataTable As DataTable
            Dim ltext As String = ""
            Dim vTextRow As Object
            Dim lkey As String = "cleanUpTextSuccess"
            Dim strsql As String = _
            "select n1.text from notifications n1" & _
            " where n1.languageCode=@languageCode And n1.key='" & lkey & "'"

            vDataTable = dbReadDataTable(strsql, New SQLiteParameter("@languageCode", rescueCardLanguageCode))
            If vDataTable.Rows.Count > 0 Then
                For Each vTextRow In vDataTable.Rows
                    ltext = CType(vTextRow(0), String)
                Next
            End If
            Return ltext

        End Function

        ''' <summary>
        ''' Notification text for key serviceError in the selected language. The last matching row
        ''' wins, and the result is empty when none exists.
        ''' </summary>
        Public Function getServiceErrorMessage(ByVal langSelectedCode As String) As String
            Dim vDataTable As DataTable
            Dim lText As String = ""
            Dim vTextRow As Object
            Dim lkey As String = "serviceError"
            Dim strsql As String = _
            "select n1.text from notifications n1" & _
            " where n1.languageCode=@languageCode And n1.key='" & lkey & "'"

            vDataTable = dbReadDataTable(strsql, New SQLiteParameter("@languageCode", langSelectedCode))
            If vDataTable.Rows.Count > 0 Then
                For Each vTextRow In vDataTable.Rows
                    lText = CType(vTextRow(0), String)
                Next
            End If
            Return lText

        End Function


        ''' <summary>
        ''' Wraps a code and its optional name into a keyValueType. For ut codes only the key is
        ''' filled and the value stays empty.
        ''' </summary>
        Public Function getKeyValueCode(ByVal uKey As String, Optional ByVal uValue As String = "") As keyValueType
            Dim vResult As New keyValueType
            vResult.key = uKey
            vResult.value = uValue
            Return vResult
        End Function


        ''' <summary>
        ''' Runs the hsn/tsn vehicle lookup. GetDistinctAvVector and getDistinctAvCodeList must run
        ''' first, because GetRescueSheetVehicleList is handed the lists they leave in fields. Any
        ''' exception, for example a vector piece that is not numeric, is logged and turns into an
        ''' empty list.
        ''' </summary>
        Public Function getVehicleDataByHsnTsn(ByVal hsn As String, ByVal tsn As String, ByVal Lang As Array) As List(Of vehicleAndRescueSheetDataType)
            Util.writeToLog(Util.logMessageAction.ENTER, "")
            Try
                ' Nothing becomes an empty string so the parameters bind text instead of null.
                hsn = If(hsn, "")
                tsn = If(tsn, "")
                Dim VehicleRescueInfoList As New List(Of vehicleAndRescueSheetDataType)

                GetDistinctAvVector(hsn, tsn)
                getDistinctAvCodeList(hsn, tsn)
                Util.writeToLog(Util.logMessageAction.LEAVE, "")
                ' The field lists are passed by reference, so they can lose rows inside
                ' GetRescueSheetVehicleList. In this mode VINReq is False, so AvCodes and utVal
                ' are not read there.
                VehicleRescueInfoList = GetRescueSheetVehicleList(hsn, tsn, mAvVectorFilterList, motorAvCodeFilterList, karosserieCodeFilterList, av1CodeFilterList, av2CodeFilterList, False, Nothing, String.Empty, Lang)
                Return VehicleRescueInfoList
            Catch ex As Exception
                Util.writeToLog(Util.logMessageAction.EXCEPTION, vbNewLine & ex.StackTrace)
                Return New List(Of vehicleAndRescueSheetDataType)
            End Try


        End Function

        ''' <summary>
        ''' Matches each equipment code row (motor, karosserie, av1, av2 lists read at the same
        ''' index, so all must be at least as long as the motor list) against the codes packed in
        ''' the av vector strings. Rows with matches become candidates and contradicted rows are
        ''' dropped. If candidates remain, only those with the highest match count stay. The
        ''' remaining codes are then queried through getFinalList, and one result with names is
        ''' built per returned row.
        ''' </summary>
        Public Function GetRescueSheetVehicleList(ByVal hsn As String, ByVal tsn As String, ByVal uAvVectorList As List(Of String), ByVal uMotorAvCodeList As List(Of Integer), ByVal uKarosserieAvCodeList As List(Of Integer), ByVal uAv1CodeList As List(Of Integer), ByVal uAv2CodeList As List(Of Integer), ByVal VINReq As Boolean, ByVal AvCodes As Array, ByVal utVal As String, ByVal Lang As Array) As List(Of vehicleAndRescueSheetDataType)
            Dim VehicleRescueInfoList As New List(Of vehicleAndRescueSheetDataType)
            Dim motorAvCodelst As New List(Of Integer)
            Dim karosserieAvCodelst As New List(Of Integer)
            Dim av1Codelst As New List(Of Integer)
            Dim av2Codelst As New List(Of Integer)
            ' candidateRowIdxLst and matchCntLst are parallel lists: entry i of matchCntLst is the
            ' match count of row candidateRowIdxLst(i).
            Dim candidateRowIdxLst As New List(Of Integer)
            Dim matchCntLst As New List(Of Integer)
            Dim remIdx As New List(Of Integer)
            ' Every code from every vector, each held once.
            Dim avVectlst As New List(Of Integer)
            Dim avVectMatch As Boolean = False
            Dim MtchCnt As Integer = 0

            ' Each vector string is cut into consecutive 5-character pieces parsed as integers, so
            ' "0012300045" gives 123 and 45. The loop count is the length divided by 5, so a
            ' one-character string such as the "0" placeholder yields no code.
            For Each item As String In uAvVectorList
                Dim StartIndex As Integer = 0
                Dim Length As Integer = 5
                Dim AvVectTmp As String
                Dim AvVectInt As Integer
                Dim StrLngth As Integer = item.Length

                For x As Integer = 1 To StrLngth / 5
                    If StartIndex < StrLngth Then
                        AvVectTmp = item.Substring(StartIndex, Length)
                        ' A piece that is not numeric makes CType throw.
                        If Not avVectlst.Contains(CType(AvVectTmp, Integer)) Then
                            avVectlst.Add(CType(AvVectTmp, Integer))
                        End If
                        ' Both branches advance StartIndex by 5.
                        If StartIndex = 0 Then
                            StartIndex = 5
                        Else
                            StartIndex = StartIndex + 5
                        End If
                    End If
                Next
            Next

            ' Each pass scores one row. MtchCnt counts how many of its codes equal vector codes.
            ' avVectMatch is rewritten at each vector code: a match sets it True, and a non-zero
            ' code that differs and has not matched yet sets it False. A code of 0 never rules its
            ' own row out.
            For motorCntr As Integer = 0 To uMotorAvCodeList.Count - 1
                avVectMatch = True
                Dim KarosserieMtch As Boolean = False
                Dim Av1Mtch As Boolean = False
                Dim MotorAvMtch As Boolean = False
                Dim Av2Mtch As Boolean = False
                MtchCnt = 0
                ' Example: motor 100, karosserie 0, vector codes {100, 200}. At 100 the motor
                ' matches (count 1). At 200 the motor has already matched and karosserie is 0, so
                ' the row stays a match. With motor 300 instead, 100 sets it False and the count
                ' stays 0.
                For avVectCntr As Integer = 0 To avVectlst.Count - 1

                    If uMotorAvCodeList(motorCntr) = avVectlst(avVectCntr) Then
                        MotorAvMtch = True
                        avVectMatch = True
                        MtchCnt = MtchCnt + 1
                    ElseIf Not uMotorAvCodeList(motorCntr) = 0 And Not uMotorAvCodeList(motorCntr) = avVectlst(avVectCntr) And Not MotorAvMtch Then
                        avVectMatch = False
                    End If
                    ' A karosserie match still loses when the motor code is non-zero, differs from
                    ' this vector code and has not matched yet.
                    If uKarosserieAvCodeList(motorCntr) = avVectlst(avVectCntr) Then
                        KarosserieMtch = True
                        avVectMatch = True
                        MtchCnt = MtchCnt + 1
                        If Not uMotorAvCodeList(motorCntr) = 0 And Not uMotorAvCodeList(motorCntr) = avVectlst(avVectCntr) And Not MotorAvMtch Then
                            avVectMatch = False
                        End If
                    ElseIf Not uKarosserieAvCodeList(motorCntr) = 0 And Not uKarosserieAvCodeList(motorCntr) = avVectlst(avVectCntr) And Not KarosserieMtch Then
                        avVectMatch = False
                    End If

                    ' Only in VIN mode are av1 and av2 compared. Their mismatches rule a row out
                    ' only in narrower cases: the motor is 0 and karosserie has matched, or both
                    ' are 0 and utVal is non-blank and equal to 0. When utVal is non-blank and not
                    ' 0, the mismatch adds to the count instead.
                    If VINReq Then
                        If uAv1CodeList(motorCntr) = avVectlst(avVectCntr) Then
                            Av1Mtch = True
                            avVectMatch = True
                            MtchCnt = MtchCnt + 1
                            If (Not uMotorAvCodeList(motorCntr) = 0 And Not uMotorAvCodeList(motorCntr) = avVectlst(avVectCntr) And Not MotorAvMtch) Or (Not uKarosserieAvCodeList(motorCntr) = 0 And Not uKarosserieAvCodeList(motorCntr) = avVectlst(avVectCntr) And Not KarosserieMtch) Then
                                avVectMatch = False
                            End If
                        ElseIf Not uAv1CodeList(motorCntr) = 0 And Not uAv1CodeList(motorCntr) = avVectlst(avVectCntr) And Not Av1Mtch And uMotorAvCodeList(motorCntr) = 0 And KarosserieMtch Then
                            avVectMatch = False
                        ElseIf Not uAv1CodeList(motorCntr) = 0 And Not uAv1CodeList(motorCntr) = avVectlst(avVectCntr) And Not Av1Mtch And uMotorAvCodeList(motorCntr) = 0 And uKarosserieAvCodeList(motorCntr) = 0 And (Not utVal.Trim() = String.Empty And utVal = 0) Then
                            avVectMatch = False
                        ElseIf Not uAv1CodeList(motorCntr) = 0 And Not uAv1CodeList(motorCntr) = avVectlst(avVectCntr) And Not Av1Mtch And uMotorAvCodeList(motorCntr) = 0 And uKarosserieAvCodeList(motorCntr) = 0 And (Not utVal.Trim() = String.Empty And Not utVal = 0) Then
                            MtchCnt = MtchCnt + 1
                        End If
                        If uAv2CodeList(motorCntr) = avVectlst(avVectCntr) Then
                            Av2Mtch = True
                            avVectMatch = True
                            MtchCnt = MtchCnt + 1
                            If (Not uMotorAvCodeList(motorCntr) = 0 And Not uMotorAvCodeList(motorCntr) = avVectlst(avVectCntr) And Not MotorAvMtch) Or (Not uKarosserieAvCodeList(motorCntr) = 0 And Not uKarosserieAvCodeList(motorCntr) = avVectlst(avVectCntr) And Not KarosserieMtch) Or (Not uAv1CodeList(motorCntr) = 0 And Not uAv1CodeList(motorCntr) = avVectlst(avVectCntr) And Not Av1Mtch) Then
                                avVectMatch = False
                            End If
                        ElseIf Not uAv2CodeList(motorCntr) = 0 And Not uAv2CodeList(motorCntr) = avVectlst(avVectCntr) And Not Av2Mtch And uMotorAvCodeList(motorCntr) = 0 And KarosserieMtch And Av1Mtch Then
                            avVectMatch = False
                        ElseIf Not uAv2CodeList(motorCntr) = 0 And Not uAv2CodeList(motorCntr) = avVectlst(avVectCntr) And Not Av2Mtch And uMotorAvCodeList(motorCntr) = 0 And uKarosserieAvCodeList(motorCntr) = 0 And Av1Mtch And (Not utVal.Trim() = String.Empty And utVal = 0) Then
                            avVectMatch = False
                        ElseIf Not uAv2CodeList(motorCntr) = 0 And Not uAv2CodeList(motorCntr) = avVectlst(avVectCntr) And Not Av2Mtch And uMotorAvCodeList(motorCntr) = 0 And uKarosserieAvCodeList(motorCntr) = 0 And Av1Mtch = 0 And (Not utVal.Trim() = String.Empty And Not utVal = 0) Then
                            MtchCnt = MtchCnt + 1
                        End If
                    End If
                Next

                ' remIdx collects contradicted rows in ascending index order.
                If Not avVectMatch Then
                    remIdx.Add(motorCntr)
                End If

                ' In VIN mode a candidate needs at least one match and no contradiction. Otherwise
                ' one match is enough, and contradicted candidates are taken out again through
                ' remIdx below.
                If VINReq Then
                    If MtchCnt > 0 And avVectMatch Then
                        If Not candidateRowIdxLst.Contains(motorCntr) Then
                            candidateRowIdxLst.Add(motorCntr)
                            matchCntLst.Add(MtchCnt)
                        End If
                    End If
                Else
                    If MtchCnt > 0 Then
                        If Not candidateRowIdxLst.Contains(motorCntr) Then
                            candidateRowIdxLst.Add(motorCntr)
                            matchCntLst.Add(MtchCnt)
                        End If
                    End If
                End If

            Next

            Try

                If remIdx.Count > 0 Then
                    For Each remOmit As Integer In remIdx
                        ' matchCntLst must lose its entry first, because its position is
                        ' looked up in candidateRowIdxLst, which no longer holds remOmit after
                        ' the next line. Removing from both at the same position keeps the two
                        ' lists aligned. A row that never became a candidate (no match) is
                        ' in neither list.
                        If candidateRowIdxLst.Contains(remOmit) Then
                            matchCntLst.RemoveAt(candidateRowIdxLst.IndexOf(remOmit))
                            candidateRowIdxLst.Remove(remOmit)
                        End If
                    Next
                End If

            Catch ex As Exception

            End Try

            Dim finalDt As DataTable

            ' With no candidate left, contradicted rows are deleted from the passed lists
            ' themselves, which are the caller's lists. Reversing remIdx deletes high indices
            ' first: for {1, 3}, deleting 3 then 1 hits the intended rows, while deleting 1 first
            ' would move the old row 3 to index 2.
            If candidateRowIdxLst.Count <= 0 Then
                If remIdx.Count > 0 Then
                    remIdx.Reverse()
                    For Each remOmit As Integer In remIdx
                        uMotorAvCodeList.RemoveAt(remOmit)
                        uKarosserieAvCodeList.RemoveAt(remOmit)
                        uAv1CodeList.RemoveAt(remOmit)
                        uAv2CodeList.RemoveAt(remOmit)
                    Next
                End If

                ' Whatever rows were not contradicted, possibly all of them, go to the query
                ' unchanged.
                finalDt = getFinalList(hsn, tsn, uMotorAvCodeList, uKarosserieAvCodeList, uAv1CodeList, uAv2CodeList, VINReq, AvCodes)
            Else
                Dim MaxCntr As Integer = 0
                Dim IsMaxGrtr As Boolean = False
                ' IsMaxGrtr becomes True when a count differs from an earlier positive
                ' maximum, in whichever order. Counts {2,3,1} and {3,2} keep only the rows
                ' with the highest count; equal counts keep all rows.
                For Each MtCntr As Integer In matchCntLst
                    If MtCntr <> MaxCntr And Not MaxCntr = 0 Then
                        IsMaxGrtr = True
                    End If
                    If MtCntr > MaxCntr Then
                        MaxCntr = MtCntr
                    End If
                Next

                ' Only rows whose count equals MaxCntr stay. For counts {2, 3, 1}, only the row
                ' with 3 is kept.
                If IsMaxGrtr Then

                    Dim CntVar As Integer = 0

                    ' CntVar walks matchCntLst in step with candidateRowIdxLst, which maps each
                    ' count back to its row index.
                    For Each cnt As Integer In matchCntLst
                        If MaxCntr = cnt Then
                            motorAvCodelst.Add(uMotorAvCodeList(candidateRowIdxLst(CntVar)))
                            karosserieAvCodelst.Add(uKarosserieAvCodeList(candidateRowIdxLst(CntVar)))
                            av1Codelst.Add(uAv1CodeList(candidateRowIdxLst(CntVar)))
                            av2Codelst.Add(uAv2CodeList(candidateRowIdxLst(CntVar)))
                        End If
                        CntVar = CntVar + 1
                    Next

                Else
                    ' All counts were equal, so every candidate is kept in candidate order.
                    For x As Integer = 0 To candidateRowIdxLst.Count - 1
                        motorAvCodelst.Add(uMotorAvCodeList(candidateRowIdxLst(x)))
                        karosserieAvCodelst.Add(uKarosserieAvCodeList(candidateRowIdxLst(x)))
                        av1Codelst.Add(uAv1CodeList(candidateRowIdxLst(x)))
                        av2Codelst.Add(uAv2CodeList(candidateRowIdxLst(x)))
                    Next
                End If
                finalDt = getFinalList(hsn, tsn, motorAvCodelst, karosserieAvCodelst, av1Codelst, av2Codelst, VINReq, AvCodes)
            End If

            ' One result object is built per zuordnung row returned by getFinalList.
            For Each dr As DataRow In finalDt.Rows
                Dim RescueInfo As New vehicleAndRescueSheetDataType

                ' fza, hst and ht of this row. GetHaupValue needs all three to find the haupttyp
                ' ID for the ht name.
                Dim haupttypKey As Array = New Object(2) {dr("fzaCode"), dr("hstCode"), dr("htCode")}

                ' GetHaupValue has no declared return type and returns Object, hence the CType to
                ' String for each name.
                RescueInfo.fza = getKeyValueCode(dr("fzaCode").ToString, CType(GetHaupValue(dr("fzaCode").ToString, CType(benennungsklasseFza, String), haupttypKey, Lang), String))
                RescueInfo.hst = getKeyValueCode(dr("hstCode").ToString, CType(GetHaupValue(dr("hstCode").ToString, CType(benennungsklasseHst, String), haupttypKey, Lang), String))
                RescueInfo.ht = getKeyValueCode(dr("htCode").ToString, CType(GetHaupValue(dr("htCode").ToString, CType(benennungsklasseHt, String), haupttypKey, Lang), String))

                ' Fixed positions: 0 fza, 1 hst, 2 ht, 3 motor, 4 karosserie, 5 av1, 6 av2.
                ' GetAvValues reads positions 0, 1 and 3 to 6, and GetDistinctUtList reads
                ' positions 0 to 2.
                Dim rowCodes As String() = New String() {dr("fzaCode").ToString, dr("hstCode").ToString, dr("htCode").ToString, dr("motorAvCode").ToString, dr("karosserieAvCode").ToString, dr("sonstigeAv1Code").ToString, dr("sonstigeAv2Code").ToString}

                If VINReq Then
                    Dim utCodeLst As List(Of keyValueType) = New List(Of keyValueType)
                    ' In VIN mode the ut list is the single code at AvCodes(3), without a name.
                    utCodeLst.Add(getKeyValueCode(CType(AvCodes(3), String)))
                    RescueInfo.utList = utCodeLst.ToArray

                Else
                    ' GetDistinctUtList returns an Object holding a keyValueType array, so it is
                    ' cast back here.
                    RescueInfo.utList = CType(GetDistinctUtList(hsn, tsn, rowCodes), keyValueType())
                End If

                RescueInfo.motorAv = getKeyValueCode(dr("motorAvCode").ToString, CType(GetAvValues("MOTOR", rowCodes, CType(benennungsklasseAv, String), Lang), String))
                RescueInfo.karosserieAv = getKeyValueCode(dr("karosserieAvCode").ToString, CType(GetAvValues("KAROSSERIE", rowCodes, CType(benennungsklasseAv, String), Lang), String))
                RescueInfo.sonstigeAv1 = getKeyValueCode(dr("sonstigeAv1Code").ToString, CType(GetAvValues("AV1", rowCodes, CType(benennungsklasseAv, String), Lang), String))
                RescueInfo.sonstigeAv2 = getKeyValueCode(dr("sonstigeAv2Code").ToString, CType(GetAvValues("AV2", rowCodes, CType(benennungsklasseAv, String), Lang), String))
                ' Zero-padded fza (2), hst (3) and lfnr (4) joined with dashes: fza 1, hst 45,
                ' lfnr 7 give "01-045-0007". Longer values are not cut.
                RescueInfo.rescueSheetID = dr("fzaCode").ToString.Trim.PadLeft(2, "0"c) & "-" & dr("hstCode").ToString.Trim.PadLeft(3, "0"c) & "-" & dr("lfnr").ToString.Trim.PadLeft(4, "0"c)

                VehicleRescueInfoList.Add(RescueInfo)
            Next
            Util.writeToLog(Util.logMessageAction.LEAVE, "")
            Return VehicleRescueInfoList
        End Function

        ''' <summary>
        ''' Selects the zuordnung rows with the given code lists. In VIN mode fza/hst/ht come from
        ''' AvCodes(0) to AvCodes(2). Otherwise they come from a join with utvHsnTsn on the hsn/tsn.
        ''' Each code column is filtered by its own IN list, so a row may combine a motor code from
        ''' one kept row with a karosserie code from another. The result is a DataTable returned as
        ''' Object.
        ''' </summary>
        Public Function getFinalList(ByVal hsn As String, ByVal tsn As String, ByVal uMotorAvCodeList As List(Of Integer), ByVal uKarosserieAvCodeList As List(Of Integer), ByVal uAv1CodeList As List(Of Integer), ByVal uAv2CodeList As List(Of Integer), ByVal VINReq As Boolean, ByVal AvCodes As Array)
            Dim strsql As String = ""
            Dim vParameters As New List(Of SQLiteParameter)
            If VINReq Then
                vParameters.Add(New SQLiteParameter("@fzaCode", Convert.ToString(AvCodes(0))))
                vParameters.Add(New SQLiteParameter("@hstCode", Convert.ToString(AvCodes(1))))
                vParameters.Add(New SQLiteParameter("@htCode", Convert.ToString(AvCodes(2))))
                strsql = "select distinct z.fzaCode,z.hstCode,z.htCode,z.motorAvCode,z.karosserieAvCode,z.sonstigeAv1Code,z.sonstigeAv2Code,z.lfnr from zuordnung z " & ("where z.fzaCode=@fzaCode and z.hstCode=@hstCode and z.htCode=@htCode ") & "and z.motorAvCode in (" & String.Join(", ", TimerSettings.getStringArrayForList(uMotorAvCodeList)) & ") and z.karosserieAvCode in (" & String.Join(", ", TimerSettings.getStringArrayForList(uKarosserieAvCodeList)) & ")" & "and z.sonstigeAv1Code in (" & String.Join(", ", TimerSettings.getStringArrayForList(uAv1CodeList)) & ") and sonstigeAv2Code in (" & String.Join(", ", TimerSettings.getStringArrayForList(uAv2CodeList)) & ")"
            Else
                vParameters.Add(New SQLiteParameter("@hsn", hsn))
                vParameters.Add(New SQLiteParameter("@tsn", tsn))
                strsql = "select distinct z.fzaCode,z.hstCode,z.htCode,z.motorAvCode,z.karosserieAvCode,z.sonstigeAv1Code,z.sonstigeAv2Code,z.lfnr from zuordnung z inner join utvHsnTsn h on z.fzaCode=h.fzaCode where z.hstCode=h.hstCode and z.htCode=h.htCode " & "and h.hsn=@hsn and h.tsn=@tsn " & "and z.motorAvCode in (" + String.Join(", ", TimerSettings.getStringArrayForList(uMotorAvCodeList)) + ") and z.karosserieAvCode in (" + String.Join(", ", TimerSettings.getStringArrayForList(uKarosserieAvCodeList)) + ")" & "and z.sonstigeAv1Code in (" + String.Join(", ", TimerSettings.getStringArrayForList(uAv1CodeList)) + ") and sonstigeAv2Code in (" + String.Join(", ", TimerSettings.getStringArrayForList(uAv2CodeList)) + ")"
            End If
            ' hsn, tsn and the AvCodes values are bound as parameters. The code lists are written
            ' into the SQL text as comma-joined values.
            Return dbReadDataTable(strsql, vParameters.ToArray())
        End Function

        ''' <summary>
        ''' Lists the distinct ut codes for the hsn/tsn and the fza, hst and ht at Av(0) to Av(2).
        ''' They come back as keyValueType entries with only the key set, converted to an array.
        ''' </summary>
        Public Function GetDistinctUtList(ByVal hsn As String, ByVal tsn As String, ByVal Av As Array)
            Dim utList As New List(Of keyValueType)
            Dim strsql As String = ""
            strsql = "select distinct utvHsnTsn.utCode from utvHsnTsn, utvAv where hsn = @hsn and tsn = @tsn And utvHsnTsn.fzaCode = @fzaCode And " & ("utvHsnTsn.hstCode = @hstCode And  utvHsnTsn.htCode = @htCode")
            Dim dt As DataTable = dbReadDataTable(strsql, _
                New SQLiteParameter("@hsn", hsn), _
                New SQLiteParameter("@tsn", tsn), _
                New SQLiteParameter("@fzaCode", Convert.ToString(Av(0))), _
                New SQLiteParameter("@hstCode", Convert.ToString(Av(1))), _
                New SQLiteParameter("@htCode", Convert.ToString(Av(2))))
            If dt.Rows.Count > 0 Then
                For Each rs As DataRow In dt.Rows
                    utList.Add(getKeyValueCode(rs("utCode").ToString))
                Next
            End If
            Return utList.ToArray
        End Function

        ''' <summary>
        ''' Stores the distinct av vectors of all utvAv rows linked to the hsn/tsn through fza, hst,
        ''' ht, ut and utv in mAvVectorFilterList, and also returns the table. With no rows the list
        ''' holds the placeholder "0", which the vector parser in GetRescueSheetVehicleList turns
        ''' into no codes.
        ''' </summary>
        Public Function GetDistinctAvVector(ByVal hsn As String, ByVal tsn As String)
            Dim strsql As String = ""
            strsql = "select distinct utvav.avVector from utvHsnTsn, utvAv where hsn = @hsn and tsn = @tsn " & "And utvHsnTsn.fzaCode = utvAv.fzaCode And utvHsnTsn.hstCode = utvAv.hstCode And  utvHsnTsn.htCode = utvAv.htCode And utvHsnTsn.utCode = utvAv.utCode And utvHsnTsn.utvCode = utvAv.utvCode"
            Dim dt As DataTable = dbReadDataTable(strsql, New SQLiteParameter("@hsn", hsn), New SQLiteParameter("@tsn", tsn))
            mAvVectorFilterList = New List(Of String)
            If dt.Rows.Count > 0 Then
                For Each rs As Object In dt.Rows
                    mAvVectorFilterList.Add(rs(0))
                Next
            Else
                mAvVectorFilterList.Add("0")
            End If
            Return dt
        End Function

        ''' <summary>
        ''' Fills the four code lists with distinct code combinations from zuordnung. fza, hst and
        ''' ht must each appear among the values linked to the hsn/tsn, tested one column at a time
        ''' and not as a combination, and the ut code must be in the ut filter. With no rows the
        ''' lists stay empty, so GetRescueSheetVehicleList then scores no row.
        ''' </summary>
        Public Function getDistinctAvCodeList(ByVal hsn As String, ByVal tsn As String) As DataTable
            Dim strsql As String = ""
            Dim dt As DataTable

            mHsnTsn = New HsnTsn(hsn, tsn)
            ' Has to run before the SQL is built, because the query embeds mUtFilterList for this
            ' hsn/tsn.
            fillUtFilter(mHsnTsn)

            strsql = "select distinct motorAvCode, karosserieAvCode, sonstigeAv1Code, sonstigeAv2Code from zuordnung z where z.hstCode in " & "(select distinct utvHsnTsn.hstCode from utvHsnTsn, utvAv where hsn = @hsn" & " and tsn = @tsn" & " And utvHsnTsn.fzaCode = utvAv.fzaCode And utvHsnTsn.hstCode = utvAv.hstCode And  utvHsnTsn.htCode = utvAv.htCode And utvHsnTsn.utCode = utvAv.utCode And utvHsnTsn.utvCode = utvAv.utvCode) and (z.fzaCode in " & "(select distinct utvHsnTsn.fzaCode from utvHsnTsn, utvAv where hsn = @hsn and tsn = @tsn " & "And utvHsnTsn.fzaCode = utvAv.fzaCode And utvHsnTsn.hstCode = utvAv.hstCode And  utvHsnTsn.htCode = utvAv.htCode And utvHsnTsn.utCode = utvAv.utCode And utvHsnTsn.utvCode = utvAv.utvCode) " & _
                "and z.htCode in (select distinct utvHsnTsn.htCode from utvHsnTsn, utvAv where hsn = @hsn and tsn = @tsn And utvHsnTsn.fzaCode = utvAv.fzaCode And utvHsnTsn.hstCode = utvAv.hstCode And  utvHsnTsn.htCode = utvAv.htCode And utvHsnTsn.utCode = utvAv.utCode And utvHsnTsn.utvCode = utvAv.utvCode)) and z.utCode in (" & _
                String.Join(", ", TimerSettings.getStringArray(mUtFilterList)) + ")"

            dt = dbReadDataTable(strsql, New SQLiteParameter("@hsn", hsn), New SQLiteParameter("@tsn", tsn))

            motorAvCodeFilterList = New List(Of Integer)
            karosserieCodeFilterList = New List(Of Integer)
            av1CodeFilterList = New List(Of Integer)
            av2CodeFilterList = New List(Of Integer)

            If dt.Rows.Count > 0 Then
                For Each rs As Object In dt.Rows
                    motorAvCodeFilterList.Add(rs(0))
                    karosserieCodeFilterList.Add(rs(1))
                    av1CodeFilterList.Add(rs(2))
                    av2CodeFilterList.Add(rs(3))
                Next
            End If
            Return dt
        End Function

        ''' <summary>
        ''' Fills the fza, hst, ht, ut and vector lists with one entry per linked row, in step, and
        ''' returns the table. By default stripAvVector stores "0" instead of each vector. With no
        ''' rows every list gets a single 0 or "0", so later IN lists are not empty.
        ''' </summary>
        Public Function getVehicleListBasedOnHsnTsn(ByVal hsn As String, ByVal tsn As String, Optional ByVal stripAvVector As Boolean = True) As DataTable
            Dim vSql As String = ""
            Dim vDataTable As DataTable
            vSql = "select distinct utvHsnTsn.fzaCode, utvHsnTsn.hstCode, utvHsnTsn.htCode, utvAv.utCode, utvav.avVector from utvHsnTsn, utvAv where hsn = @hsn and tsn = @tsn " & _
           "And utvHsnTsn.fzaCode = utvAv.fzaCode And utvHsnTsn.hstCode = utvAv.hstCode And  utvHsnTsn.htCode = utvAv.htCode And utvHsnTsn.utCode = utvAv.utCode And utvHsnTsn.utvCode = utvAv.utvCode"
            vDataTable = dbReadDataTable(vSql, New SQLiteParameter("@hsn", hsn), New SQLiteParameter("@tsn", tsn))

            mFzaCodeFilterList = New List(Of Integer)
            mHstCodeFilterList = New List(Of Integer)
            mHtCodeFilterList = New List(Of Integer)
            mUtCodeFilterList = New List(Of Integer)
            mAvVectorFilterList = New List(Of String)

            If vDataTable.Rows.Count > 0 Then
                For Each row In vDataTable.Rows
                    mFzaCodeFilterList.Add(CType(row(0), Integer))
                    mHstCodeFilterList.Add(CType(row(1), Integer))
                    mHtCodeFilterList.Add(CType(row(2), Integer))
                    mUtCodeFilterList.Add(CType(row(3), Integer))
                    If stripAvVector = False Then
                        mAvVectorFilterList.Add(CType(row(4), String))
                    Else
                        mAvVectorFilterList.Add("0")
                    End If
                Next
            Else
                mFzaCodeFilterList.Add(0)
                mHstCodeFilterList.Add(0)
                mHtCodeFilterList.Add(0)
                mUtCodeFilterList.Add(0)
                mAvVectorFilterList.Add("0")
            End If
            Return vDataTable
        End Function

        ''' <summary>
        ''' Reads mFzaCodeFilterList, mHstCodeFilterList and mHtCodeFilterList, so
        ''' getVehicleListBasedOnHsnTsn must have run first. hsn and tsn are used only to refresh
        ''' the ut filter. Fills five lists in step, including lfnr, and leaves them empty when
        ''' nothing matches.
        ''' </summary>
        Public Function getAvCodeList(ByVal hsn As String, ByVal tsn As String) As DataTable
            Dim strsql As String = ""
            Dim dt As DataTable

            mHsnTsn = New HsnTsn(hsn, tsn)
            fillUtFilter(mHsnTsn)

            strsql = "select distinct motorAvCode, karosserieAvCode, sonstigeAv1Code, sonstigeAv2Code, lfnr from zuordnung z where z.hstCode in (" + String.Join(", ", TimerSettings.getStringArrayForList(mHstCodeFilterList)) + ")" & _
                " and ( " & _
                "(z.fzaCode in (" + String.Join(", ", TimerSettings.getStringArrayForList(mFzaCodeFilterList)) + ")" & _
                " and z.htCode in (" + String.Join(", ", TimerSettings.getStringArrayForList(mHtCodeFilterList)) + ")) " & _
                ") and z.utCode in (" + String.Join(", ", TimerSettings.getStringArray(mUtFilterList)) + ")"

            dt = dbReadDataTable(strsql)

            motorAvCodeFilterList = New List(Of Integer)
            karosserieCodeFilterList = New List(Of Integer)
            av1CodeFilterList = New List(Of Integer)
            av2CodeFilterList = New List(Of Integer)
            lfnrFilterList = New List(Of Integer)

            If dt.Rows.Count > 0 Then
                For Each rs As Object In dt.Rows
                    motorAvCodeFilterList.Add(rs(0))
                    karosserieCodeFilterList.Add(rs(1))
                    av1CodeFilterList.Add(rs(2))
                    av2CodeFilterList.Add(rs(3))
                    lfnrFilterList.Add(rs(4))
                Next
            End If
            Return dt
        End Function

        ''' <summary>
        ''' Collects the ut codes that occur both in utvAv rows linked to the hsn/tsn and in
        ''' zuordnung rows with the same fza, hst, ht and ut. The fallback 0 keeps "utCode in (...)"
        ''' valid when nothing matches.
        ''' </summary>
        Private Sub fillUtFilter(ByVal uHsnTsn As HsnTsn)
            Dim vSql As String = ""
            Dim vDataTable As DataTable

            mUtFilterList = Nothing

            vSql = vSql + "select distinct utvAv.utCode"
            vSql = vSql + "  from utvAv, utvHsnTsn, zuordnung z"
            vSql = vSql + " where utvHsnTsn.fzaCode = utvAv.fzaCode"
            vSql = vSql + " and utvHsnTsn.hstCode = utvAv.hstCode"
            vSql = vSql + " and utvHsnTsn.htCode = utvAv.htCode"
            vSql = vSql + " and utvHsnTsn.utCode = utvAv.utCode"
            vSql = vSql + " and utvHsnTsn.utvCode = utvAv.utvCode"
            vSql = vSql + " and z.fzaCode = utvAv.fzaCode "
            vSql = vSql + " and z.hstCode = utvAv.hstCode "
            vSql = vSql + " and z.htCode = utvAv.htCode "
            vSql = vSql + " and z.utCode = utvAv.utCode "
            vSql = vSql + " and utvHsnTsn.hsn = @hsn"
            vSql = vSql + " and utvHsnTsn.tsn = @tsn"

            vDataTable = dbReadDataTable(vSql, New SQLiteParameter("@hsn", uHsnTsn.hsn), New SQLiteParameter("@tsn", uHsnTsn.tsn))
            mUtFilterList = New HashSet(Of Integer)
            If vDataTable.Rows.Count > 0 Then
                For Each row In vDataTable.Rows
                    mUtFilterList.Add(CType(row(0), Integer))
                Next
            Else
                mUtFilterList.Add(0)
            End If
        End Sub


        ''' <summary>
        ''' Fills the response for a licence plate. A plate starting with "__" triggers a local
        ''' lookup of hsn/tsn after the user confirms a dialog. Any other plate goes to the remote
        ''' vehicle data call on TimerSettings, and its last returned vehicle supplies hsn/tsn and
        ''' vehicle fields. Both paths end in getVehicleDataByHsnTsn. Status is written only on the
        ''' local path or after an exception, so a successful remote lookup leaves Status as the
        ''' caller passed it.
        ''' </summary>
        Public Function getServiceVehicleDataFromLicencePlate(ByRef bradalinVehicleRequestType As getBradalinBasicVehicleIdentificationDataRequestType, ByRef bradalinVehicleResponseType As getBradalinBasicVehicleIdentificationDataResponseType, ByRef Status As statusType) As getBradalinBasicVehicleIdentificationDataResponseType

            Dim vLicenseCountryCode As String = bradalinVehicleRequestType.vehicleKey.licence.countryCode
            Dim vLicensePlate As String = bradalinVehicleRequestType.vehicleKey.licence.licenceNumber

            Dim VehicleDataObj As New Global.dorsario.utility.TimerSettings

            Dim getvehicledataresp As getVehicleDataResponseType = Nothing

            Dim vehicleData As New vehicleDataType
            Dim RescueInfoList As New List(Of vehicleAndRescueSheetDataType)
            Util.writeToLog(Util.logMessageAction.ENTER, "uCountryCode=" & vLicenseCountryCode & "'/'" & vLicensePlate & "'")

            Dim isCleansing As Boolean = False
            Try
                If Not vLicensePlate.StartsWith("__") Then

                    ' Comparing a String with Nothing in VB is also True for an empty string, so
                    ' both cases send "D".
                    getvehicledataresp = VehicleDataObj.getVehicleDataForBRADALINService(If(vLicenseCountryCode = Nothing, "D", vLicenseCountryCode), vLicensePlate, bradalinVehicleRequestType.clientLanguage)

                    Dim getVehicleDataLength As Integer = getvehicledataresp.vehicleData.Length
                    Dim currentData As vehicleDataType = Nothing

                    ' Only the last vehicle is kept. An empty array leaves currentData Nothing,
                    ' and the next lines then throw into the Catch below.
                    For i As Integer = 0 To getVehicleDataLength - 1
                        currentData = getvehicledataresp.vehicleData(i)
                    Next
                    isCleansing = False

                    RescueInfoList = getVehicleDataByHsnTsn(currentData.kbaKeyType.hsn, currentData.kbaKeyType.tsn, bradalinVehicleRequestType.dataLanguagePriority)
                    bradalinVehicleResponseType.vehicleData = vehicleData

                    bradalinVehicleResponseType.vehicleData.fuelName = currentData.fuelName
                    bradalinVehicleResponseType.vehicleData.fuelCategory = currentData.fuelCategory
                    bradalinVehicleResponseType.vehicleData.fuelType = currentData.fuelType
                    bradalinVehicleResponseType.vehicleData.startDate = currentData.startDate
                    bradalinVehicleResponseType.vehicleData.endtDate = currentData.endtDate
                    bradalinVehicleResponseType.vehicleData.kbaKeyType = currentData.kbaKeyType
                    bradalinVehicleResponseType.vehicleData.vin = currentData.vin

                ElseIf vLicensePlate.StartsWith("__") Or isCleansing Then

                    Dim vDialogResult As MsgBoxResult
                    vDialogResult = MsgBox("Lokale Suche durchführen?", MsgBoxStyle.YesNo)

                    If vDialogResult = MsgBoxResult.Yes Then
                        Dim vHsn As String = ""
                        Dim vTsn As String = ""
                        Dim vSql As String = ""

                        ' The plate is looked up with underscores and spaces removed and quotes
                        ' doubled for the SQL literal, so "__AB 123" is searched as "AB123".
                        vSql = "select distinct licenseHsnTsn.hsn, licenseHsnTsn.tsn from licenseHsnTsn " & _
                         " WHERE licenseHsnTsn.license='" & vLicensePlate.Replace("_", "").Replace(" ", "").Trim().Replace("'", "''") & "'"
                        Dim vDataTable As DataTable = dbReadDataTable(vSql)
                        If vDataTable.Rows.Count > 0 Then
                            ' Only a single mapping is used. Several matching rows leave hsn and
                            ' tsn blank.
                            If vDataTable.Rows.Count = 1 Then
                                vHsn = CType(vDataTable.Rows(0)(0), String)
                                vTsn = CType(vDataTable.Rows(0)(1), String)
                            End If
                        Else
                            ' With no mapping, the input itself is read as "<HSN>-<TSN>" after
                            ' removing underscores: "__603-123" gives "603" and "123".
                            Dim vHsnTsnParts() As String
                            vHsnTsnParts = vLicensePlate.Replace("_", "").Split("-"c)

                            If vHsnTsnParts.Length <> 2 Then
                                MsgBox("Eingabe hat nicht das notwendige Format <HSN>-<TSN>!", MsgBoxStyle.Critical)
                            Else
                                Dim tmpStr As String = ""
                                ' An hsn longer than 4 or a tsn longer than 3 characters only
                                ' produces an error message, and hsn and tsn stay blank.
                                If vHsnTsnParts(0).Trim.Length > 4 Or vHsnTsnParts(1).Trim.Length > 3 Then
                                    tmpStr = "Fehlerhafte Länge bei HSN/TSN:"
                                    If vHsnTsnParts(0).Trim.Length > 4 Then
                                        tmpStr = tmpStr & vbNewLine & "  " & "Länge der HSN '" & vHsnTsnParts(0).Trim & "' " & vHsnTsnParts(0).Trim.Length & " maximale HSN-Länge: 4"
                                    End If
                                    If vHsnTsnParts(1).Trim.Length > 3 Then
                                        tmpStr = tmpStr & vbNewLine & "  " & "Länge der TSN '" & vHsnTsnParts(1).Trim & "' " & vHsnTsnParts(1).Trim.Length & ", maximale TSN-Länge: 3"
                                    End If
                                    MsgBox(tmpStr, MsgBoxStyle.Critical)
                                Else
                                    vHsn = vHsnTsnParts(0).Trim
                                    vTsn = vHsnTsnParts(1).Trim
                                End If
                            End If
                        End If
                        ' Left-pads with zeros by prefixing and keeping the rightmost characters:
                        ' "603" becomes "0000603" and then "0603", and tsn "12" becomes "012".
                        ' Blank values are not padded.
                        If vHsn = "" Or vTsn = "" Then
                        Else
                            vHsn = "0000" & vHsn
                            vTsn = "000" & vTsn
                            vHsn = vHsn.Substring(vHsn.Length - 4)
                            vTsn = vTsn.Substring(vTsn.Length - 3)
                        End If

                        ' Runs even when hsn or tsn stayed blank after a format or length error.
                        RescueInfoList = getVehicleDataByHsnTsn(vHsn, vTsn, bradalinVehicleRequestType.dataLanguagePriority)
                        Dim vHsnTsn As New kbaKeyType
                        vHsnTsn.hsn = vHsn
                        vHsnTsn.tsn = vTsn
                        ' Fuel fields are cleared and the dates come from the request, because the
                        ' local lookup supplies only hsn/tsn.
                        bradalinVehicleResponseType.vehicleData = vehicleData
                        bradalinVehicleResponseType.vehicleData.fuelName = String.Empty
                        bradalinVehicleResponseType.vehicleData.fuelCategory = 0
                        bradalinVehicleResponseType.vehicleData.fuelType = String.Empty
                        bradalinVehicleResponseType.vehicleData.startDate = bradalinVehicleRequestType.vehicleKey.startDate
                        bradalinVehicleResponseType.vehicleData.endtDate = bradalinVehicleRequestType.vehicleKey.endDate
                        bradalinVehicleResponseType.vehicleData.kbaKeyType = vHsnTsn
                        bradalinVehicleResponseType.vehicleData.vin = String.Empty

                    End If

                    Status.messageCode = "0"
                    Status.severityCode = "0"
                    Status.messageCodeSpecified = False
                    Status.severityCodeSpecified = False
                    Status.Value = String.Empty

                End If

            Catch ex As Exception

                ' When the remote call returned a response before the failure, its status is
                ' copied. Otherwise a fixed error code and the exception message are reported.
                If (getvehicledataresp IsNot Nothing) Then
                    Status.messageCode = getvehicledataresp.responseStatus.status.messageCode
                    Status.severityCode = getvehicledataresp.responseStatus.status.severityCode
                    Status.messageCodeSpecified = True
                    Status.severityCodeSpecified = True
                    Status.severityText = getvehicledataresp.responseStatus.status.severityText
                    Status.Value = getvehicledataresp.responseStatus.status.Value
                Else
                    Status.messageCode = 50005
                    Status.severityCode = 1
                    Status.messageCodeSpecified = True
                    Status.severityCodeSpecified = True
                    Status.severityText = "Error Fetching VehicleData"
                    Status.Value = ex.Message
                End If

            End Try

            ' Reached in every case, so the response always carries a status and the rescue list
            ' as far as it was filled, which is empty after an early failure.
            bradalinVehicleResponseType.responseStatus = New responseStatusType()
            bradalinVehicleResponseType.responseStatus.status = Status
            bradalinVehicleResponseType.vehicleAndRescueSheetDataList = RescueInfoList.ToArray


            Return bradalinVehicleResponseType

        End Function


        ''' <summary>
        ''' Forwards the VIN request to a new TimerSettings instance and returns its response
        ''' unchanged.
        ''' </summary>
        Public Function getServiceVehicleDataFromVIN(ByRef bradalinVehicleRequestType As getBradalinBasicVehicleIdentificationDataRequestType) As getVehicleDataResponseType
            Return New Global.dorsario.utility.TimerSettings().GetVehicleDataForVIN(bradalinVehicleRequestType)
        End Function

        ''' <summary>
        ''' Reads the user-interaction flag for "HSNTSN", "LICENCE" or "VIN" from the property
        ''' table, and returns False when the property row is missing. No other requestedtype is
        ''' mapped. CBool accepts "True"/"False" and numeric text, and throws on other text.
        ''' </summary>
        Public Function UserInteractionRequired(requestedtype As String) As Boolean

            Dim strsql As String = String.Empty
            Dim dt As DataTable = Nothing


            Select Case requestedtype

                Case "HSNTSN"
                    strsql = "select value from property where key = 'service.userinteraction.hsntsn'"

                Case "LICENCE"
                    strsql = "select value from property where key = 'service.userinteraction.license'"

                Case "VIN"
                    strsql = "select value from property where key = 'service.userinteraction.vin'"
            End Select
            dt = dbReadDataTable(strsql)

            If dt.Rows.Count > 0 Then
                Return CBool(dt.Rows(0)("value").ToString)
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Uses the first two characters of localeCode as the language, so "de-DE" looks up "de". A
        ''' localeCode shorter than two characters makes Substring throw. The first matching row's
        ''' text is returned, or an empty string.
        ''' </summary>
        Public Function GetNotificationText(localeCode As String, key As String)
            Dim strsql As String = String.Empty
            Dim dt As DataTable = Nothing

            strsql = "select text from notifications where key=@key and languageCode=@languageCode"

            dt = dbReadDataTable(strsql, New SQLiteParameter("@key", key), New SQLiteParameter("@languageCode", localeCode.Substring(0, 2)))

            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)("text").ToString
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Returns the benennung name of a code in the best available language. For the ht class,
        ''' codeWert is the haupttyp ID found from Haup's fza/hst/ht, and HaupCode is not used.
        ''' Other classes use HaupCode directly. An empty Lang restricts the search to 'de'.
        ''' Otherwise each language becomes its own parameter.
        ''' </summary>
        Public Function GetHaupValue(ByVal HaupCode As String, ByVal benennungsklasseCode As String, ByVal Haup As Array, ByVal Lang As Array)
            Dim strsql As String = String.Empty
            Dim dt As DataTable = Nothing

            Dim vParameters As New List(Of SQLiteParameter)
            vParameters.Add(New SQLiteParameter("@benennungsKlasse", benennungsklasseCode.ToString))
            If benennungsklasseCode = CStr(benennungsklasseHt) Then
                vParameters.Add(New SQLiteParameter("@fzaCode", Haup(0).ToString))
                vParameters.Add(New SQLiteParameter("@hstCode", Haup(1).ToString))
                vParameters.Add(New SQLiteParameter("@htCode", Haup(2).ToString))
                strsql = "select distinct b.text,b.langIsoCode" & _
                " from benennung b where b.codeWert=(select ID from haupttyp where fzaCode=@fzaCode" & _
                " and hstCode=@hstCode" & _
                " and htcode=@htCode) and b.benennungsKlasse=@benennungsKlasse" & _
                " and langIsoCode in (" + If(Lang.Length = 0, "'de'", getLanguageParameters(Lang, vParameters)) + ") order by b.langIsoCode"
            Else
                vParameters.Add(New SQLiteParameter("@codeWert", HaupCode.ToString))
                strsql = "select distinct b.text,b.langIsoCode" & _
                    " from benennung b where b.codeWert=@codeWert and b.benennungsKlasse=@benennungsKlasse" & _
                    " and langIsoCode in (" + If(Lang.Length = 0, "'de'", getLanguageParameters(Lang, vParameters)) + ") order by b.langIsoCode"
            End If
            dt = dbReadDataTable(strsql, vParameters.ToArray())
            If dt.Rows.Count > 0 And Lang.Length = 0 Then
                Return dt.Rows(0)("text").ToString
            ElseIf dt.Rows.Count > 0 And Lang.Length > 0 Then
                Dim drows As DataRow()
                ' Rows arrive sorted by langIsoCode, but the first language in Lang order that has
                ' a row wins: with Lang {"en", "de"} and both texts present, "en" is returned. The
                ' first row is the fallback.
                For langCnt As Integer = 0 To Lang.Length - 1

                    ' Quotes are doubled because the language code goes into a DataTable filter
                    ' expression.
                    drows = dt.Select("langIsoCode='" + Convert.ToString(Lang(langCnt)).Replace("'", "''") + "'")
                    If drows.Length > 0 Then
                        Return drows(0)("text").ToString
                    End If
                Next
                Return dt.Rows(0)("text").ToString
            Else
                Return String.Empty
            End If

        End Function

        Public Function GetAvValues(ByVal AvTypeValue As String, ByVal Av As Array, ByVal benennungsklasseCode As String, ByVal Lang As Array)
            Dim strsql As String = String.Empty
            Dim dt As DataTable = Nothing

            Dim vParameters As New List(Of SQLiteParameter)
            vParameters.Add(New SQLiteParameter("@benennungsklasse", benennungsklasseCode))
            vParameters.Add(New SQLiteParameter("@fzaCode", Av(0).ToString))
            vParameters.Add(New SQLiteParameter("@hstCode", Av(1).ToString))
            strsql = "select distinct b.text,b.langIsoCode" & _
                     " from benennung b, zuordnung z, language l where b.benennungsklasse=@benennungsklasse" & _
                     " and b.codeWert=case when @AVCode <> 0 then (select ID from av where fzaCode=@fzaCode" & _
                     " and hstCode=@hstCode" & _
                     " and avCode=@AVCode) else 0 end" & _
                     " and @AVType" & _
                     " and b.langIsoCodeID=l.ID " & _
                     " AND l.langIsoCode in (" & If(Lang.Length = 0, "'de'", getLanguageParameters(Lang, vParameters)) & ") order by b.langIsoCode"
            ' Each case binds @avValue from its rowCodes position (3 to 6) and replaces @AVCode
            ' with a column name. String.Replace is case-sensitive, so "@avValue" is not touched
            ' by the "@AVCode" replacement.
            Select Case AvTypeValue
                Case "MOTOR"
                    vParameters.Add(New SQLiteParameter("@avValue", Av(3).ToString))
                    strsql = strsql.Replace("@AVType", "z.motorAvCode=@avValue").Replace("@AVCode", "z.motorAvCode")
                Case "KAROSSERIE"
                    vParameters.Add(New SQLiteParameter("@avValue", Av(4).ToString))
                    strsql = strsql.Replace("@AVType", "z.karosserieAvCode=@avValue").Replace("@AVCode", "z.karosserieAvCode")
                Case "AV1"
                    vParameters.Add(New SQLiteParameter("@avValue", Av(5).ToString))
                    strsql = strsql.Replace("@AVType", "z.sonstigeAv1Code=@avValue").Replace("@AVCode", "z.sonstigeAv1Code")
                Case "AV2"
                    vParameters.Add(New SQLiteParameter("@avValue", Av(6).ToString))
                    strsql = strsql.Replace("@AVType", "z.sonstigeAv2Code=@avValue").Replace("@AVCode", "z.sonstigeAv2Code")
            End Select
            dt = dbReadDataTable(strsql, vParameters.ToArray())
            If dt.Rows.Count > 0 And Lang.Length = 0 Then
                Return dt.Rows(0)("text").ToString
            ElseIf dt.Rows.Count > 0 And Lang.Length > 0 Then
                Dim drows As DataRow()
                For langCnt As Integer = 0 To Lang.Length - 1

                    drows = dt.Select("langIsoCode='" + Convert.ToString(Lang(langCnt)).Replace("'", "''") + "'")
                    If drows.Length > 0 Then
                        Return drows(0)("text").ToString
                    End If
                Next
                Return dt.Rows(0)("text").ToString
            Else
                Return String.Empty
            End If

        End Function

        ''' <summary>
        ''' Checks CountryCode against the comma-separated rdbdata.countries property, ignoring
        ''' case. Entries are not trimmed, so in "DE, AT" the entry " AT" does not equal "AT". A
        ''' missing property gives False.
        ''' </summary>
        Public Function isCountryInList(ByVal CountryCode As String)
            Dim strsql As String = String.Empty
            Dim dt As DataTable = Nothing

            strsql = String.Format("select value from property where key='{0}'", "rdbdata.countries")
            dt = dbReadDataTable(strsql)
            If dt.Rows.Count > 0 Then
                Dim result = dt.Rows(0)("value").ToString

                Dim countryList() As String
                countryList = result.Split(","c)

                For Each cntry In countryList
                    If cntry.ToUpper = CountryCode.ToUpper Then
                        Return True
                    End If
                Next

                Return False
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Quotes each language and joins them with commas, so {"de", "en"} gives "'de','en'". An
        ''' empty array leaves the string empty, and Remove(-1) then throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Function GetStringValue(ByVal lang As Array)
            Dim strLst As String = String.Empty
            For Each language As String In lang
                strLst = strLst + "'" + language + "',"
            Next
            Return strLst.Remove(strLst.Length - 1)
        End Function

        Private Function getLanguageParameters(ByVal uLang As Array, ByVal uParameters As List(Of SQLiteParameter)) As String
            Dim vNames As New List(Of String)
            For Each vLanguage As String In uLang
                Dim vName As String = "@lang" & vNames.Count
                uParameters.Add(New SQLiteParameter(vName, vLanguage))
                vNames.Add(vName)
            Next
            Return String.Join(", ", vNames)
        End Function

        ''' <summary>
        ''' Looks up hsn/tsn for a five-part key (fza, hst, ht, ut, utv at positions 0 to 4) and
        ''' returns the first row as "hsn-tsn", for example "0603-123". The result is an empty
        ''' string when nothing matches.
        ''' </summary>
        Public Function GetHsnTsnForDATECode(ByVal DATECode As Array)
            Dim strsql As String = String.Empty
            Dim dt As DataTable = Nothing

            strsql = "select hsn||'-'||tsn as HSNTSN from utvHsnTsn where " + _
                     "utvHsnTsn.fzaCode=@fzaCode" + _
                     " and utvHsnTsn.hstCode=@hstCode" + _
                     " and utvHsnTsn.htCode=@htCode" + _
                     " and utvHsnTsn.utCode=@utCode" + _
                     " and utvHsnTsn.utvCode=@utvCode"

            dt = dbReadDataTable(strsql, _
                New SQLiteParameter("@fzaCode", Convert.ToString(DATECode(0))), _
                New SQLiteParameter("@hstCode", Convert.ToString(DATECode(1))), _
                New SQLiteParameter("@htCode", Convert.ToString(DATECode(2))), _
                New SQLiteParameter("@utCode", Convert.ToString(DATECode(3))), _
                New SQLiteParameter("@utvCode", Convert.ToString(DATECode(4))))
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)("HSNTSN").ToString
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Returns the first utvProtoVIN row for the VIN as "code,hsn,tsn". COALESCE turns a
        ''' missing hsn or tsn into a blank, so three comma-separated parts remain. Nothing is
        ''' searched as an empty string, and quotes are doubled for the SQL literal.
        ''' </summary>
        Public Function GetDatCode(ByVal VINNumber As String)
            Dim strsql As String = String.Empty
            Dim dt As DataTable = Nothing

            strsql = "select dat€Code as DATCode,COALESCE(KBAHSN,'') as hsn,COALESCE(KBATSN,'') as tsn from utvProtoVIN where utvProtoVIN.VINNumber='" + If(VINNumber, "").Replace("'", "''") + "'"

            dt = dbReadDataTable(strsql)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)("DATCode").ToString + "," + dt.Rows(0)("hsn").ToString + "," + dt.Rows(0)("tsn").ToString
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Same query as fillUtFilter, but it returns the ut codes as a list without touching
        ''' mUtFilterList. The fallback single 0 applies when nothing matches.
        ''' </summary>
        Public Function GetUtCode(ByVal hsn As String, ByVal tsn As String) As List(Of Integer)
            Dim strsql As String = ""
            Dim dt As DataTable
            Dim utCodeList As New List(Of Integer)

            strsql = "select distinct utvAv.utCode from utvAv, utvHsnTsn, zuordnung z where utvHsnTsn.fzaCode = utvAv.fzaCode and utvHsnTsn.hstCode = utvAv.hstCode and utvHsnTsn.htCode = utvAv.htCode and utvHsnTsn.utCode = utvAv.utCode and utvHsnTsn.utvCode = utvAv.utvCode and z.fzaCode = utvAv.fzaCode and z.hstCode = utvAv.hstCode and z.htCode = utvAv.htCode and z.utCode = utvAv.utCode and utvHsnTsn.hsn = @hsn and utvHsnTsn.tsn = @tsn"
            dt = dbReadDataTable(strsql, New SQLiteParameter("@hsn", hsn), New SQLiteParameter("@tsn", tsn))
            If dt.Rows.Count > 0 Then
                For Each r As Object In dt.Rows
                    utCodeList.Add(r(0))
                Next
            Else
                utCodeList.Add(0)
            End If
            Return utCodeList
        End Function

        ''' <summary>
        ''' Returns every av vector stored for the exact five-part key at positions 0 to 4. The list
        ''' is empty when no row matches or the query fails.
        ''' </summary>
        Public Function GetAvListForDATCode(ByVal DATCode As Array)
            Dim AvList As List(Of String)
            Dim strsql As String = String.Empty
            Dim dt As DataTable = Nothing

            AvList = New List(Of String)
            strsql = "select avVector from utvav where utvAv.fzaCode=@fzaCode" + _
                     " and utvAv.hstCode=@hstCode" + _
                     " and utvAv.htCode=@htCode" + _
                     " and utvAv.utCode=@utCode" + _
                     " and utvAv.utvCode=@utvCode"

            dt = dbReadDataTable(strsql, _
                New SQLiteParameter("@fzaCode", Convert.ToString(DATCode(0))), _
                New SQLiteParameter("@hstCode", Convert.ToString(DATCode(1))), _
                New SQLiteParameter("@htCode", Convert.ToString(DATCode(2))), _
                New SQLiteParameter("@utCode", Convert.ToString(DATCode(3))), _
                New SQLiteParameter("@utvCode", Convert.ToString(DATCode(4))))
            If dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    AvList.Add(row("avVector").ToString)
                Next
                Return AvList
            Else
                Return New List(Of String)
            End If
        End Function

    End Class

End Module
