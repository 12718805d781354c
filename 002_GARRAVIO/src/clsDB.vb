' Writes rows of in-memory DataTables into an external database as INSERT statements through the
' SQL Server, OLE DB, ODBC or Oracle providers, and reads query results back into DataTables. A
' matching table, loaded from an XML file when the owning form is assigned, maps each external
' column name and type to a column ordinal of the source rows. The INSERT text is built from that
' map: the column list comes first, then the values. Each insert opens a connection for one
' statement and closes it again. The configured connection type decides which provider's save
' methods act, and the others return True without doing anything. The parent form must be set
' before any save or read, because the connection string, the table name and error logging all
' come from it, and failures are logged and turned into False results rather than thrown.
Option Strict On
Option Explicit On 

Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.OracleClient


''' <summary>
''' Holds one live connection, command and adapter field per provider. Each save or read replaces
''' that provider's connection field and clears it again on disconnect, so one instance should not
''' run two operations of the same provider at once.
''' </summary>
Friend Class clsDB
    Implements IDisposable

    ''' <summary>
    ''' Source of the connection settings and the error log. While it is Nothing, WriteError drops
    ''' every message without a trace.
    ''' </summary>
    Private MyParent As frmUVIS = Nothing
    Private disposed As Boolean = False
    ''' <summary>
    ''' Invariant culture, given to the matching DataSet in New so that values read from the XML do
    ''' not depend on the machine's regional settings.
    ''' </summary>
    Private CI As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' Receives the matching table from the XML file. Only its first table is used, with columns
    ''' EXT_NAME, EXT_TYPE and INT_INDEX.
    ''' </summary>
    Private ds As DataSet = Nothing

    Private sql_connection As SqlConnection = Nothing, sql_command As SqlCommand = Nothing
    Private sql_dataadapter As SqlDataAdapter = Nothing

    Private ole_connection As OleDbConnection = Nothing, ole_command As OleDbCommand = Nothing
    Private ole_dataadapter As OleDbDataAdapter = Nothing

    Private odbc_connection As OdbcConnection = Nothing, odbc_command As OdbcCommand = Nothing
    Private odbc_dataadapter As OdbcDataAdapter = Nothing

    Private oracle_connection As OracleConnection = Nothing, oracle_command As OracleCommand = Nothing
    Private oracle_dataadapter As OracleDataAdapter = Nothing

    ''' <summary>
    ''' ExtFieldNames, ExtFieldTypes and IntIndex are parallel arrays with one entry per matching
    ''' row. They stay Nothing when the matching file is missing or has no rows.
    ''' </summary>
    Private ExtFieldNames() As String = Nothing
    Private ExtFieldTypes() As String = Nothing
    Private IntIndex() As Integer = Nothing

    Friend ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposed
        End Get
    End Property

    ''' <summary>
    ''' Setting the parent also loads the matching table. The matching file path is only known
    ''' through the parent, so the arrays cannot be filled before this setter runs.
    ''' </summary>
    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
            ' With no matching file, the arrays keep whatever they held before, which is Nothing
            ' for a new instance.
            If (System.IO.File.Exists(MyParent.Get_Database_Matching_Table_Path)) Then
                ' The matching file is read as Windows-1252 text into ds, and then flattened into
                ' the parallel arrays.
                MyParent._Writer.DS_Read_XML(MyParent.Get_Database_Matching_Table_Path, ds, System.Text.Encoding.GetEncoding("windows-1252"))
                PrepareMatchingTable()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Closes and releases every provider object that is still set, then the matching DataSet.
    ''' MyParent is cleared only after the Try block, so an error inside it can still be logged.
    ''' </summary>
    Private Sub CleanUp()
        Try
            If sql_connection IsNot Nothing Then
                sql_connection.Close()
                sql_connection.Dispose()
                sql_connection = Nothing
            End If
            If sql_command IsNot Nothing Then
                sql_command.Dispose()
                sql_command = Nothing
            End If
            If sql_dataadapter IsNot Nothing Then
                sql_dataadapter.Dispose()
                sql_dataadapter = Nothing
            End If

            If ole_connection IsNot Nothing Then
                ole_connection.Close()
                ole_connection.Dispose()
                ole_connection = Nothing
            End If
            If ole_command IsNot Nothing Then
                ole_command.Dispose()
                ole_command = Nothing
            End If
            If ole_dataadapter IsNot Nothing Then
                ole_dataadapter.Dispose()
                ole_dataadapter = Nothing
            End If

            If odbc_connection IsNot Nothing Then
                odbc_connection.Close()
                odbc_connection.Dispose()
                odbc_connection = Nothing
            End If
            If odbc_command IsNot Nothing Then
                odbc_command.Dispose()
                odbc_command = Nothing
            End If
            If odbc_dataadapter IsNot Nothing Then
                odbc_dataadapter.Dispose()
                odbc_dataadapter = Nothing
            End If

            If oracle_connection IsNot Nothing Then
                oracle_connection.Close()
                oracle_connection.Dispose()
                oracle_connection = Nothing
            End If
            If oracle_command IsNot Nothing Then
                oracle_command.Dispose()
                oracle_command = Nothing
            End If
            If oracle_dataadapter IsNot Nothing Then
                oracle_dataadapter.Dispose()
                oracle_dataadapter = Nothing
            End If

            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing
            End If

            CI = Nothing
        Catch ex As Exception
            WriteError("Sub CleanUp", ex)
        End Try
        MyParent = Nothing
    End Sub

    ''' <summary>
    ''' CleanUp runs only when disposing is True and the instance is not yet disposed. The flag is
    ''' set True in every case, so a second Dispose call does nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposed Then
                If disposing Then
                    Me.CleanUp()
                    Me.disposed = True
                End If
            End If
            Me.disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " & disposing.ToString, ex)
            'Could not dispose class.
        End Try
    End Sub
    ''' <summary>
    ''' Public dispose path: releases resources through Dispose(True), and the finalizer call is
    ''' suppressed even though this class declares no finalizer.
    ''' </summary>
    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the class name and the caller to the exception text and hands the result to the
    ''' parent. Any exception here, including a Nothing parent before SetMyParent or after CleanUp,
    ''' is swallowed.
    ''' </summary>
    Private Sub WriteError(ByVal Caller As String, ByVal e As Exception)
        Try
            Dim Message As String = "Class clsDB, " & Caller & vbNewLine & e.ToString
            MyParent.WriteErrorM(Message, e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates the empty matching DataSet that SetMyParent later fills. If this fails, MyParent is
    ''' still Nothing, so the error is not logged anywhere.
    ''' </summary>
    Friend Sub New()
        Try
            ds = New DataSet("DB_MATCHING")
            ds.Locale = CI
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each public Save_ wrapper returns False for a Nothing argument and otherwise passes it to
    ''' the matching private provider method. The private method decides whether anything is
    ''' written.
    ''' </summary>
    Friend Function Save_SQL_Server_DataTable(ByRef dt As DataTable) As Boolean
        If dt Is Nothing Then Return False
        Return SaveSQLServerDataTable(dt)
    End Function

    Friend Function Save_SQL_Server_DataRow(ByRef row As DataRow) As Boolean
        If row Is Nothing Then Return False
        Return SaveSQLServerDataRow(row)
    End Function

    Friend Function Save_OLE_DataRow(ByRef row As DataRow) As Boolean
        If row Is Nothing Then Return False
        Return SaveOLEDataRow(row)
    End Function

    Friend Function Save_OLE_DataTable(ByRef dt As DataTable) As Boolean
        If dt Is Nothing Then Return False
        Return SaveOLEDataTable(dt)
    End Function

    Friend Function Save_ODBC_DataRow(ByRef row As DataRow) As Boolean
        If row Is Nothing Then Return False
        Return SaveODBCDataRow(row)
    End Function

    Friend Function Save_ODBC_DataTable(ByRef dt As DataTable) As Boolean
        If dt Is Nothing Then Return False
        Return SaveODBCDataTable(dt)
    End Function

    Friend Function Save_Oracle_DataRow(ByRef row As DataRow) As Boolean
        If row Is Nothing Then Return False
        Return SaveOracleDataRow(row)
    End Function

    Friend Function Save_Oracle_DataTable(ByRef dt As DataTable) As Boolean
        If dt Is Nothing Then Return False
        Return SaveOracleDataTable(dt)
    End Function


    ''' <summary>
    ''' Copies the first table of ds into the parallel arrays. Names are trimmed, types are trimmed
    ''' and lower-cased so GetValue can test for substrings such as "date", and INT_INDEX is
    ''' converted with CInt.
    ''' </summary>
    Private Sub PrepareMatchingTable()
        Try
            If ds Is Nothing Then Exit Sub
            If ds.Tables.Count = 0 Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            ' The three arrays are sized to the row count, so index i refers to the same matching
            ' row in every array.
            ReDim ExtFieldNames(ds.Tables(0).Rows.Count - 1)
            ReDim ExtFieldTypes(ds.Tables(0).Rows.Count - 1)
            ReDim IntIndex(ds.Tables(0).Rows.Count - 1)
            Dim row As DataRow = Nothing
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                row = ds.Tables(0).Rows(i)
                ExtFieldNames(i) = row("EXT_NAME").ToString.Trim
                ExtFieldTypes(i) = LCase(row("EXT_TYPE").ToString.Trim)
                ' A negative INT_INDEX, or an empty EXT_TYPE, leaves that external column out of
                ' every INSERT (see GetFields and GetValues).
                IntIndex(i) = CInt(row("INT_INDEX"))
            Next
        Catch ex As Exception
            WriteError("Sub PrepareMatchingTable", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds text such as "INSERT INTO [T] ([A], [B]) VALUES ('x', 1) ". The table name is taken
    ''' from the parent's connection settings.
    ''' </summary>
    Private Function GetSQLCommandFromDataRow(ByRef row As DataRow) As String
        Dim RetBu As New System.Text.StringBuilder(1000)
        Try
            RetBu.Append("INSERT INTO " & QuoteName(MyParent._DB_Connection.TableName.Trim) & " ")
            RetBu.Append(GetFields())
            RetBu.Append(GetValues(row))
        Catch ex As Exception
            WriteError("Function GetSQLCommandFromDataRow", ex)
        End Try
        Return RetBu.ToString
    End Function

    ''' <summary>
    ''' Lists the bracketed external names of every matching entry that has a type and an INT_INDEX
    ''' of 0 or more. It keeps the same filter and order as GetValues, so the columns and the values
    ''' line up.
    ''' </summary>
    Private Function GetFields() As String
        Dim Ret As String = String.Empty, bu As New System.Text.StringBuilder(1000)
        Try
            bu.Append("(")
            For i As Integer = 0 To ExtFieldNames.GetUpperBound(0)
                If ExtFieldTypes(i).Trim.Length > 0 And IntIndex(i) > -1 Then
                    bu.Append(QuoteName(ExtFieldNames(i)))
                    ' The separator is only skipped after the last array entry. If that entry is
                    ' filtered out, a trailing ", " stays in the text and is removed below.
                    ' Example: A and B kept and C skipped gives "([A], [B], ", which is trimmed to
                    ' "([A], [B]".
                    If (i < ExtFieldNames.GetUpperBound(0)) Then bu.Append(", ")
                End If
            Next
            Ret = bu.ToString
            ' With every entry filtered out, Ret is just "(" and Substring throws. Ret is already
            ' assigned at that point, so after the error is logged the result is "() ".
            If Ret.Substring(Ret.Length - 2, 2) = ", " Then
                Ret = Ret.Substring(0, Ret.Length - 2)
            End If
        Catch ex As Exception
            WriteError("Function GetFields", ex)
        End Try
        Return Ret & ") "
    End Function

    ''' <summary>
    ''' For each kept matching entry, reads the source row's column at ordinal IntIndex(i) as
    ''' trimmed text and formats it by that entry's external type. The trailing separator is handled
    ''' the same way as in GetFields.
    ''' </summary>
    Private Function GetValues(ByRef dr As DataRow) As String
        Dim Ret As String = String.Empty, bu As New System.Text.StringBuilder(1000)
        Try
            bu.Append("VALUES (")
            For i As Integer = 0 To IntIndex.GetUpperBound(0)
                If ExtFieldTypes(i).Trim.Length > 0 And IntIndex(i) > -1 Then
                    bu.Append(GetValue(dr(IntIndex(i)).ToString.Trim, i))
                    If (i < IntIndex.GetUpperBound(0)) Then bu.Append(", ")
                End If
            Next
            Ret = bu.ToString
            If Ret.Substring(Ret.Length - 2, 2) = ", " Then
                Ret = Ret.Substring(0, Ret.Length - 2)
            End If
        Catch ex As Exception
            WriteError("Function GetFields", ex)
        End Try
        Return Ret & ") "
    End Function

    ''' <summary>
    ''' Wraps a name in square brackets and doubles any "]" inside it, so "a]b" becomes "[a]]b]" and
    ''' the name cannot end the bracket early.
    ''' </summary>
    Private Function QuoteName(ByVal Name As String) As String
        Return "[" & Name.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Turns one source value into SQL literal text, choosing the format by substring matches on
    ''' the lower-cased external type. The tests run in the order date, string, bool; any other type
    ''' is treated as a number.
    ''' </summary>
    Private Function GetValue(ByVal Value As String, ByVal Index As Integer) As String
        Dim bu As New System.Text.StringBuilder(100)
        Try
            ' A lower-case copy lets the bool test below compare with "true" only; string and
            ' date values keep their case.
            Dim LowerValue As String = LCase(Value)
            ' Dates are passed as quoted text exactly as they appear in the source. Doubling each
            ' single quote keeps the literal intact, for example O'Hara becomes 'O''Hara'.
            If Me.ExtFieldTypes(Index).IndexOf("date", System.StringComparison.CurrentCulture) > -1 Then
                Return ("'" & Value.Trim.Replace("'", "''") & "'")

            ElseIf Me.ExtFieldTypes(Index).IndexOf("string", System.StringComparison.CurrentCulture) > -1 Then
                Return ("'" & Value.Trim.Replace("'", "''") & "'")

            ElseIf Me.ExtFieldTypes(Index).IndexOf("bool", System.StringComparison.CurrentCulture) > -1 Then
                ' Only the text "true", in any letter case, becomes 1. Every other value,
                ' including an empty one, becomes 0.
                If LowerValue = "true" Then Return "1" Else Return "0"

            Else
                ' A comma is taken as the decimal mark, so "3,5" becomes "3.5". A value with both
                ' marks, such as "1,234.5", becomes "1.234.5", fails the parse and is written as
                ' NULL.
                Value = Value.Replace(",", ".")
                Dim Number As Double
                ' The parse only validates the text. The text itself, not the parsed Double, is
                ' inserted, so its digits go into the statement unchanged.
                If Double.TryParse(Value.Trim, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, Number) Then
                    Return Value.Trim
                End If
                Return "NULL"
            End If
        Catch ex As Exception
            WriteError("Function GetValue, Value = " & Value, ex)
        End Try
        ' Only reached after an exception, when nothing was appended to bu; an empty string is
        ' then returned.
        Return bu.ToString
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' SQL SERVER 2000
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function SaveSQLServerData(ByVal SQLCommandText As String) As Boolean
        ' Runs one statement on a fresh SQL Server connection. When the connection type is not SQL
        ' Server, it returns True without doing anything. On failure the connection is closed
        ' again and False is returned.
        Try
            If MyParent._DB_Connection.ConnectionType = ConnectionType.SQLServer Then
                If ConnectSQLServer() Then
                    sql_connection.Open()
                    sql_command = New SqlCommand
                    sql_command.CommandType = CommandType.Text
                    sql_command.CommandText = SQLCommandText
                    sql_command.Connection = sql_connection
                    sql_command.ExecuteNonQuery()
                    DisconnectSQLServer()
                End If
            End If
            Return True
        Catch ex As Exception
            WriteError("Function SaveSQLServerData, SQLCommandText = " & SQLCommandText, ex)
            DisconnectSQLServer()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Inserts each row whose column 13 is True, one connection per row. Column 13 must convert
    ''' with CBool; a value that cannot be converted ends the whole loop through the Catch block and
    ''' returns False.
    ''' </summary>
    Private Function SaveSQLServerDataTable(ByRef dt As DataTable) As Boolean
        Try
            Dim row As DataRow = Nothing, SQLCommand As String = String.Empty, AllSaved As Boolean = True
            If MyParent._DB_Connection.ConnectionType = ConnectionType.SQLServer Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    row = dt.Rows(i)
                    If CBool(row(13)) Then
                        SQLCommand = GetSQLCommandFromDataRow(row)
                        ' A failed insert is logged and the loop goes on, but the method then
                        ' returns False.
                        If Not SaveSQLServerData(SQLCommand) Then AllSaved = False
                    End If
                Next
            End If
            row = Nothing : SQLCommand = Nothing
            Return AllSaved
        Catch ex As Exception
            WriteError("Function SaveSQLServerDataTable, tb.TableName = " & dt.TableName, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unlike the table method and the other providers' row methods, this one does not check column
    ''' 13, so the row is always inserted. It returns True whenever no exception escapes, whatever
    ''' the result of SaveSQLServerData.
    ''' </summary>
    Private Function SaveSQLServerDataRow(ByRef row As DataRow) As Boolean
        Try
            Dim SQLCommand As String = String.Empty
            If MyParent._DB_Connection.ConnectionType = ConnectionType.SQLServer Then
                SQLCommand = GetSQLCommandFromDataRow(row)
                SaveSQLServerData(SQLCommand)
            End If
            row = Nothing : SQLCommand = Nothing
            Return True
        Catch ex As Exception
            WriteError("Function SaveSQLServerDataRow, row = " & row.ToString, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears dt, then fills it with the query result. On an exception, dt is disposed and, being
    ''' ByRef, the caller's variable is set to Nothing.
    ''' </summary>
    Friend Function Get_SQL_String(ByRef dt As DataTable, ByVal SQLString As String) As Boolean
        Try
            If dt Is Nothing Then Return False
            If dt.Rows.Count > 0 Then dt.Rows.Clear()
            If ConnectSQLServer() Then
                ' The adapter opens the still-closed connection for Fill and closes it afterwards,
                ' so the connection is not opened here.
                sql_dataadapter = New SqlDataAdapter(SQLString, sql_connection)
                sql_dataadapter.Fill(dt)
                DisconnectSQLServer()
                Return True
            End If
        Catch ex As Exception
            WriteError("Function Get_SQL_String, SQLString = " & SQLString, ex)
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Only creates the connection object from the trimmed connection string; callers open it
    ''' themselves. It returns False, with the error logged, when the string is rejected.
    ''' </summary>
    Friend Function ConnectSQLServer() As Boolean
        Try
            sql_connection = New SqlConnection(MyParent._DB_Connection.ConnectionString.Trim)
            Return True
        Catch ex As Exception
            WriteError("Sub ConnectSQLServer", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Waits 10 ms, then closes and releases the current SQL Server connection if there is one. It
    ''' is called on both the success and the failure paths.
    ''' </summary>
    Friend Function DisconnectSQLServer() As Boolean
        Try
            System.Threading.Thread.Sleep(10)
            If sql_connection IsNot Nothing Then
                sql_connection.Close()
                sql_connection.Dispose()
                sql_connection = Nothing
            End If
            Return True
        Catch ex As Exception
            WriteError("Sub DisconnectSQLServer", ex)
        End Try
        Return False
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' MS ACCESS
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function SaveOLEDataTable(ByRef dt As DataTable) As Boolean
        ' Same row selection and result rule as SaveSQLServerDataTable, but it only acts when the
        ' connection type is MSAccess and it sends each insert through OLE DB.
        Try
            Dim SQLCommand As String = String.Empty, row As DataRow = Nothing, AllSaved As Boolean = True
            If MyParent._DB_Connection.ConnectionType = ConnectionType.MSAccess Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    row = dt.Rows(i)
                    If CBool(row(13)) Then
                        SQLCommand = GetSQLCommandFromDataRow(row)
                        If Not SaveOLEData(SQLCommand) Then AllSaved = False
                    End If
                Next
            End If
            row = Nothing : SQLCommand = String.Empty

            Return AllSaved
        Catch ex As Exception
            WriteError("Function SaveOLEDataTable, tb.TableName = " & dt.TableName, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Inserts the row only when its column 13 is True. The result is True whenever no exception
    ''' escapes, even if the insert failed inside SaveOLEData.
    ''' </summary>
    Private Function SaveOLEDataRow(ByRef row As DataRow) As Boolean
        Try
            Dim SQLCommand As String = String.Empty
            If MyParent._DB_Connection.ConnectionType = ConnectionType.MSAccess Then
                If CBool(row(13)) Then
                    SQLCommand = GetSQLCommandFromDataRow(row)
                    SaveOLEData(SQLCommand)
                End If
            End If
            row = Nothing : SQLCommand = String.Empty
            Return True
        Catch ex As Exception
            WriteError("Function SaveOLERow, row = " & row.ToString, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs one statement on a fresh OLE DB connection, opening it here. When ConnectOLEServer
    ''' fails, for example on Mono, nothing is run and True is still returned.
    ''' </summary>
    Private Function SaveOLEData(ByVal SQLCommandText As String) As Boolean
        Try
            If MyParent._DB_Connection.ConnectionType = ConnectionType.MSAccess Then
                If ConnectOLEServer() Then
                    ole_connection.Open()
                    ole_command = New OleDbCommand
                    ole_command.CommandType = CommandType.Text
                    ole_command.CommandText = SQLCommandText
                    ole_command.Connection = ole_connection
                    ole_command.ExecuteNonQuery()
                    DisconnectOLEServer()
                End If
            End If
            Return True
        Catch ex As Exception
            WriteError("Function SaveOLEData, SQLCommandText = " & SQLCommandText, ex)
            DisconnectOLEServer()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears dt and fills it through OLE DB. On an exception, the caller's table is disposed and
    ''' set to Nothing through the ByRef argument.
    ''' </summary>
    Friend Function Get_OLE_String(ByRef dt As DataTable, ByVal SQLString As String) As Boolean
        Try
            If dt Is Nothing Then Return False
            If dt.Rows.Count > 0 Then dt.Rows.Clear()
            If ConnectOLEServer() Then
                ole_dataadapter = New OleDbDataAdapter(SQLString, ole_connection)
                ole_dataadapter.Fill(dt)
                DisconnectOLEServer()
                Return True
            End If
        Catch ex As Exception
            WriteError("Function Get_OLE_String, SQLString = " & SQLString, ex)
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Only creates the OLE DB connection object; it is opened by SaveOLEData or by the adapter's
    ''' Fill.
    ''' </summary>
    Friend Function ConnectOLEServer() As Boolean
        Try
            ' Mono has no OLE DB: its OleDbConnection throws in New and again when the collector
            ' finalizes the half-made object, which ends the program.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then Throw New PlatformNotSupportedException("OLE DB")
            ole_connection = New OleDbConnection(MyParent._DB_Connection.ConnectionString.Trim)
            Return True
        Catch ex As Exception
            WriteError("Sub ConnectOLEServer", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Waits 10 ms, then closes and releases the OLE DB connection if there is one.
    ''' </summary>
    Friend Function DisconnectOLEServer() As Boolean
        Try
            System.Threading.Thread.Sleep(10)
            If ole_connection IsNot Nothing Then
                ole_connection.Close()
                ole_connection.Dispose()
                ole_connection = Nothing
            End If
            Return True
        Catch ex As Exception
            WriteError("Sub DisconnectOLEServer", ex)
        End Try
        Return False
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ODBC
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function SaveODBCDataTable(ByRef dt As DataTable) As Boolean
        ' Same row selection and result rule as the other table methods, active only for the ODBC
        ' connection type.
        Try
            Dim row As DataRow = Nothing, SQLCommand As String = String.Empty, AllSaved As Boolean = True
            If MyParent._DB_Connection.ConnectionType = ConnectionType.ODBC Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    row = dt.Rows(i)
                    If CBool(row(13)) Then
                        SQLCommand = GetSQLCommandFromDataRow(row)
                        If Not SaveODBCData(SQLCommand) Then AllSaved = False
                    End If
                Next
            End If
            row = Nothing : SQLCommand = String.Empty
            Return AllSaved
        Catch ex As Exception
            WriteError("Function SaveODBCDataTable, tb.TableName = " & dt.TableName, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Takes the row ByVal, unlike the other row methods, so setting Row to Nothing below does not
    ''' reach the caller. It returns True whenever no exception escapes.
    ''' </summary>
    Private Function SaveODBCDataRow(ByVal Row As DataRow) As Boolean
        Try
            Dim SQLCommand As String = String.Empty
            If MyParent._DB_Connection.ConnectionType = ConnectionType.ODBC Then
                If CBool(Row(13)) Then
                    SQLCommand = GetSQLCommandFromDataRow(Row)
                    SaveODBCData(SQLCommand)
                End If
            End If
            Row = Nothing : SQLCommand = String.Empty
            Return True
        Catch ex As Exception
            WriteError("Function SaveODBCDataRow, Row = " & Row.ToString, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs one statement on a fresh ODBC connection. When the connection type is not ODBC, or the
    ''' connection cannot be created, it returns True without running anything.
    ''' </summary>
    Private Function SaveODBCData(ByVal SQLCommandText As String) As Boolean
        Try
            If MyParent._DB_Connection.ConnectionType = ConnectionType.ODBC Then
                If ConnectODBCServer() Then
                    odbc_connection.Open()
                    odbc_command = New OdbcCommand
                    odbc_command.CommandType = CommandType.Text
                    odbc_command.CommandText = SQLCommandText
                    odbc_command.Connection = odbc_connection
                    odbc_command.ExecuteNonQuery()
                    DisconnectODBCServer()
                End If
            End If
            Return True
        Catch ex As Exception
            WriteError("Function SaveODBCData, SQLCommandText = " & SQLCommandText, ex)
            DisconnectODBCServer()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears dt and fills it through ODBC. On an exception, the caller's table is disposed and set
    ''' to Nothing.
    ''' </summary>
    Friend Function Get_ODBC_String(ByRef dt As DataTable, ByVal SQLString As String) As Boolean
        Try
            If dt Is Nothing Then Return False
            If dt.Rows.Count > 0 Then dt.Rows.Clear()
            If ConnectODBCServer() Then
                odbc_dataadapter = New OdbcDataAdapter(SQLString, odbc_connection)
                odbc_dataadapter.Fill(dt)
                DisconnectODBCServer()
                Return True
            End If
        Catch ex As Exception
            WriteError("Function Get_ODBC_String, SQLString = " & SQLString, ex)
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Only creates the ODBC connection object from the trimmed connection string; it is opened
    ''' later.
    ''' </summary>
    Friend Function ConnectODBCServer() As Boolean
        Try
            odbc_connection = New OdbcConnection(MyParent._DB_Connection.ConnectionString.Trim)
            Return True
        Catch ex As Exception
            WriteError("Sub ConnectODBCServer", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Waits 10 ms, then closes and releases the ODBC connection if there is one.
    ''' </summary>
    Friend Function DisconnectODBCServer() As Boolean
        Try
            System.Threading.Thread.Sleep(10)
            If odbc_connection IsNot Nothing Then
                odbc_connection.Close()
                odbc_connection.Dispose()
                odbc_connection = Nothing
            End If
            Return True
        Catch ex As Exception
            WriteError("Sub DisconnectODBCServer", ex)
        End Try
        Return False
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ORACLE
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function SaveOracleDataTable(ByRef dt As DataTable) As Boolean
        ' Same row selection and result rule as the other table methods, active only for the
        ' Oracle connection type.
        Try
            Dim SQLCommand As String = String.Empty, row As DataRow = Nothing, AllSaved As Boolean = True
            If MyParent._DB_Connection.ConnectionType = ConnectionType.Oracle Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    row = dt.Rows(i)
                    If CBool(row(13)) Then
                        SQLCommand = GetSQLCommandFromDataRow(row)
                        If Not SaveOracleData(SQLCommand) Then AllSaved = False
                    End If
                Next
            End If
            row = Nothing : SQLCommand = String.Empty
            Return AllSaved
        Catch ex As Exception
            WriteError("Function SaveOracleDataTable, tb.TableName = " & dt.TableName, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Inserts the row only when column 13 is True, and returns True whenever no exception escapes.
    ''' </summary>
    Private Function SaveOracleDataRow(ByRef row As DataRow) As Boolean
        Try
            Dim SQLCommand As String = String.Empty
            If MyParent._DB_Connection.ConnectionType = ConnectionType.Oracle Then
                If CBool(row(13)) Then
                    SQLCommand = GetSQLCommandFromDataRow(row)
                    SaveOracleData(SQLCommand)
                End If
            End If
            row = Nothing : SQLCommand = String.Empty
            Return True
        Catch ex As Exception
            WriteError("Function SaveOracleRow, row = " & row.ToString, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs one statement on an Oracle connection. When the connection type is not Oracle, it
    ''' returns True without running anything.
    ''' </summary>
    Private Function SaveOracleData(ByVal SQLCommandText As String) As Boolean
        Try
            ' The connection made here from the untrimmed string is replaced by the one
            ' ConnectOracleServer creates from the trimmed string, and that later connection is
            ' the one opened.
            oracle_connection = New OracleConnection(MyParent._DB_Connection.ConnectionString)
            If MyParent._DB_Connection.ConnectionType = ConnectionType.Oracle Then
                If ConnectOracleServer() Then
                    oracle_connection.Open()
                    oracle_command = New OracleCommand
                    oracle_command.CommandType = CommandType.Text
                    oracle_command.CommandText = SQLCommandText
                    oracle_command.Connection = oracle_connection
                    oracle_command.ExecuteNonQuery()
                    DisconnectOracleServer()
                End If
            End If
            Return True
        Catch ex As Exception
            WriteError("Function SaveOracleData, SQLCommandText = " & SQLCommandText, ex)
            DisconnectOracleServer()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears dt and fills it through the Oracle provider. On an exception, the caller's table is
    ''' disposed and set to Nothing.
    ''' </summary>
    Friend Function Get_Oracle_String(ByRef dt As DataTable, ByVal SQLString As String) As Boolean
        Try
            If dt Is Nothing Then Return False
            If dt.Rows.Count > 0 Then dt.Rows.Clear()
            If ConnectOracleServer() Then
                oracle_dataadapter = New OracleDataAdapter(SQLString, oracle_connection)
                oracle_dataadapter.Fill(dt)
                DisconnectOracleServer()
                Return True
            End If
        Catch ex As Exception
            WriteError("Function Get_Oracle_String, SQLString = " & SQLString, ex)
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Only creates the Oracle connection object from the trimmed connection string; it is opened
    ''' by the caller or by the adapter's Fill.
    ''' </summary>
    Friend Function ConnectOracleServer() As Boolean
        Try
            oracle_connection = New OracleConnection(MyParent._DB_Connection.ConnectionString.Trim)
            Return True
        Catch ex As Exception
            WriteError("Sub ConnectOracleServer", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Waits 10 ms, then closes and releases the Oracle connection if there is one. It is called
    ''' after each statement or fill and after each failed statement.
    ''' </summary>
    Friend Function DisconnectOracleServer() As Boolean
        Try
            System.Threading.Thread.Sleep(10)
            If oracle_connection IsNot Nothing Then
                oracle_connection.Close()
                oracle_connection.Dispose()
                oracle_connection = Nothing
            End If
            Return True
        Catch ex As Exception
            WriteError("Sub DisconnectOracleServer", ex)
        End Try
        Return False
    End Function
End Class
