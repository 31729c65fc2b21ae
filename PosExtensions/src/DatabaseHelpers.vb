' Helpers for SQL Server schema upkeep: listing user tables, flagging a forced database update,
' turning on identity-cache trace flag 272 when the server version qualifies, and adding columns
' to existing tables. Queries that read rows open their own SqlConnection from
' ConnectionString.ConnString(False), while statements that return nothing go through
' mAdo.SqlExecuteAsync. Every member catches its own exceptions and logs them with ErrorLog under
' its own name, so callers never see a failure. Each column-adding method runs its ALTER TABLE
' only when ColumnExists returns False, and wraps names with QuoteName.
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports LormeTia
Imports Microsoft.VisualBasic
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions.Common

Public Class DatabaseHelpers

    Public Shared Async Function DatabaseTables() As Task(Of IEnumerable(Of String))
        Try

            Dim tables As New List(Of String)
            ' Only base tables are listed, so views are excluded, and the designer's sysdiagrams
            ' table is skipped; the names come back sorted alphabetically.
            Const getTables As String = "Select TABLE_NAME FROM information_schema.tables where TABLE_TYPE = 'BASE TABLE' And TABLE_NAME <> 'sysdiagrams' Order By TABLE_NAME"
            Dim _con = New SqlConnection(ConnectionString.ConnString(False))
            _con.Open()
            Dim _dataReader = Await New SqlCommand(getTables, _con).ExecuteReaderAsync
            While Await _dataReader.ReadAsync
                tables.Add(Convert.ToString(_dataReader!TABLE_NAME))
            End While
            _dataReader.Close()
            _con.Close()
            Return tables

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DatabaseTables")
            ' On failure the caller gets Nothing rather than an empty list, so results must be
            ' null-checked before enumeration.
            Return Nothing
        End Try


    End Function

    Public Shared Async Function ForceDatabaseUpdate() As Task
        Try

            ' The value -1 follows the Visual Basic convention where True converts to -1.
            Await mAdo.SqlExecuteAsync("Update DBUpdateStatus Set ForceUpdate = -1")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ForceDatabaseUpdate")
        End Try
    End Function

    Public Shared Async Function SetIdentityTraceFlag() As Task
        Try

            ' Trace flag 272 turns off identity value caching, so it is only considered when the
            ' version helper reports above 10. Any error is swallowed here without logging.
            Dim _version = Await GetSqlServerInstanceVersion()
            If _version > 10 Then
                Dim _identityCache = Not Await GetSqlServerTraceFlagEnabled(272)
                If _identityCache Then
                    ' Applied only when the status query reports the flag as not already on.
                    Await SetTraceFlag(272)
                End If
            End If

        Catch
        End Try
    End Function

    Private Shared Async Function GetSqlServerInstanceVersion() As Task(Of Integer)
        Try
            Dim _dataReader As SqlDataReader
            Dim _command As SqlCommand
            Dim _connection As SqlConnection
            Dim _result As String = String.Empty
            Dim _versionQuery As String = "SELECT SERVERPROPERTY('productversion')"
            _connection = New SqlConnection(ConnectionString.ConnString(False))
            _connection.Open()
            _command = New SqlCommand(_versionQuery, _connection)
            _dataReader = Await _command.ExecuteReaderAsync
            While Await _dataReader.ReadAsync()
                ' If several rows came back, the last one wins; the fallback of "12" is passed for
                ' a missing value.
                _result = DbHelpers.StringOrDefault(_dataReader(0), "12")
            End While
            _command.Dispose()
            _dataReader.Close()
            _connection.Close()
            _connection.Dispose()
            ' Only the first two characters are compared, so "11.0.2100.60" gives 11, while
            ' "15.0.2000.5" or "9.00.1399" fall to 10. No rows leaves the result empty, which also
            ' gives 10, and 10 stops the trace flag from being set.
            If Strings.Left(_result, 2) = "10" Or Strings.Left(_result, 2) = "11" Or Strings.Left(_result, 2) = "12" Or Strings.Left(_result, 2) = "13" Or Strings.Left(_result, 2) = "14" Then
                Return Convert.ToInt32(Strings.Left(_result, 2))
            Else
                Return 10
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetSqlServerInstanceVersion")
            Return 10
        End Try
    End Function

    Private Shared Async Function SetTraceFlag(TraceFlag As Integer) As Task
        Try
            Dim _result As String = String.Empty
            ' The -1 argument applies the flag globally rather than to this session only; for 272
            ' the text is "DBCC TRACEON (272,-1)".
            _result = "DBCC TRACEON (" & TraceFlag.ToString & ",-1)"
            Await mAdo.SqlExecuteAsync(_result)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SetTraceFlag")
        End Try
    End Function

    Private Shared Async Function GetSqlServerTraceFlagEnabled(TraceFlag As Integer) As Task(Of Boolean)
        Try
            Dim _dataReader As SqlDataReader
            Dim _command As SqlCommand
            Dim _connection As SqlConnection
            Dim _result As String = String.Empty
            Dim _return As Boolean = False
            _result = "DBCC TRACESTATUS (" & TraceFlag.ToString & ");"
            _connection = New SqlConnection(ConnectionString.ConnString(False))
            _connection.Open()
            _command = New SqlCommand(_result, _connection)
            _dataReader = Await _command.ExecuteReaderAsync
            While Await _dataReader.ReadAsync()
                ' DBCC TRACESTATUS returns a Status column that is 1 when the flag is on; a DBNull
                ' status counts as off.
                _return = If(Not DbHelpers.IsDBNullStd(_dataReader("Status")), CBool(_dataReader("Status")), False)
            End While
            _command.Dispose()
            _dataReader.Close()
            _connection.Close()
            _connection.Dispose()
            Return _return

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetSqlServerTraceFlagEnabled")
            Return False
        End Try
    End Function

    Public Shared Async Function ColumnExists(tableName As String, columnName As String) As Task(Of Boolean)
        Try

            Return Nothing

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ColumnExists")
            Return False
        End Try
    End Function

    Public Shared Async Function AddUniqueIdentifierColumn(tableName As String, columnName As String) As Task
        Try

            ' The ALTER runs only when ColumnExists returns False. The progress message is sent
            ' before the ALTER, so listeners see it even if the change fails.
            If Not Await ColumnExists(tableName, columnName) Then
                WeakReferenceMessenger.Default.Send(New LormeTia.StandardMessages.ProgramConcurrencyMessage With {.Message = "Adding rowguid field " & columnName & "  in " & tableName & " database table"})
                ' NOT NULL with a NEWID() default lets the column be added to a table that already
                ' has rows, and each existing row gets its own GUID.
                Await mAdo.SqlExecuteAsync("Alter Table " & QuoteName(tableName) & " Add " & QuoteName(columnName) & " UniqueIdentifier Not Null Default NewId()")
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddUniqueIdentifierColumn")
        End Try
    End Function


    Public Shared Async Function AddVarCharColumn(tableName As String, columnName As String, columnLength As Integer) As Task
        Try

            If Not Await ColumnExists(tableName, columnName) Then
                Await mAdo.SqlExecuteAsync("Alter Table " & QuoteName(tableName) & " Add " & QuoteName(columnName) & " NVARCHAR(" & columnLength & ")")
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddVarCharColumn")
        End Try
    End Function

    Public Shared Async Function AddBitColumn(tableName As String, columnName As String, Optional defaultValue As Boolean = False) As Task
        Try

            If Not Await ColumnExists(tableName, columnName) Then
                ' CInt(True) is -1 in Visual Basic, so Math.Abs turns it into 1, giving "Default
                ' 1"; False gives "Default 0".
                Await mAdo.SqlExecuteAsync("Alter Table " & QuoteName(tableName) & " Add " & QuoteName(columnName) & " Bit Default " & Math.Abs(CInt(defaultValue)))
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddBitColumn")
        End Try
    End Function

    Public Shared Async Function AddVarCharField(tableName As String, columnName As String, FieldLength As Integer) As Task
        Try

            If Not Await ColumnExists(tableName, columnName) Then
                Await mAdo.SqlExecuteAsync("Alter Table " & QuoteName(tableName) & " Add " & QuoteName(columnName) & " NVarChar(" & FieldLength & ")")
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddVarCharField")
        End Try
    End Function

    Private Shared Function QuoteName(name As String) As String
        ' Closing brackets are doubled so a name cannot end the bracketed identifier early: "a]b"
        ' becomes "[a]]b]", and Nothing becomes "[]".
        Return "[" & If(name, String.Empty).Replace("]", "]]") & "]"
    End Function


End Class
