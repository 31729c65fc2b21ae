' Prepares a SQL Server database from script files over the connection string from
' DatabaseRoutines. The code can check master's sysdatabases for a database name, and it can copy
' a script to a temp file with text replaced. A script at a path, such as the one that copy
' returns, is run batch by batch, split on GO lines. Another routine writes a TcpPort value of
' 1433 into an instance's registry key through xp_regwrite. Status goes only to debug output, and
' most failures are swallowed: a function returns False or an empty string, and a sub just
' returns.
Imports System
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlClient.SqlConnection
Imports System.Text
Imports Microsoft.VisualBasic


Module mCreateDatabaseFromScript

    ''' <summary>
    ''' Writes only to the debug output; nothing here shows the message to a user.
    ''' </summary>
    Private Sub UpdateTextBox(ByVal sStatus As String)
        Debug.Print(sStatus)
    End Sub

    Function CheckDatabaseExists(ByVal database As String) As Boolean

        Try
            Dim sSQL As String = "select * from master.dbo.sysdatabases where name=@name"
            Dim bHasRows As Boolean = False
            ' Appends ";database=master" so the sysdatabases query runs in master, whatever the
            ' base string holds.
            Using cnDb As New SqlConnection(DatabaseRoutines.SQLServerConnectionStringNoProviderNoDatabase() & ";database=master")
                cnDb.Open()
                Using cmdDb As New SqlCommand(sSQL, cnDb)
                    ' The name is bound as a parameter, so quotes in it cannot change the query
                    ' text.
                    cmdDb.Parameters.AddWithValue("@name", database)
                    Using drDb As SqlDataReader = cmdDb.ExecuteReader()
                        bHasRows = drDb.HasRows
                    End Using
                End Using
            End Using
            ' True when at least one row matched; an unreachable server also yields False, so
            ' False cannot tell "absent" from "failed".
            Return bHasRows
        Catch ex As Exception
            Return False
        End Try

    End Function

    Function ReplaceInFileAndSaveNewFile(ByVal sFile As String, ByVal sTextToFind As String, ByVal sNewText As String) As String

        Dim sTextList As New List(Of String)
        Dim NewTmpFile As String = String.Empty
        Dim li As Integer

        Try

            ' The stamp joins unpadded parts. For example, Jan 12 at 3:04:05 gives "112345", and
            ' Nov 2 at 3:04:05 gives the same. Such times, or two calls in the same second, write
            ' to the same file.
            NewTmpFile = System.IO.Path.GetTempPath & "amigopos.tmp." & Now.Month.ToString & Now.Day.ToString & Now.Hour.ToString & Now.Minute.ToString & Now.Second.ToString & ".txt"

            Using sR As StreamReader = New StreamReader(sFile)
                Do While Not sR.EndOfStream
                    sTextList.Add(sR.ReadLine)
                Loop
            End Using

            ' Each line is handled on its own, so matches cannot span lines, and Replace changes
            ' every occurrence within a line. The loop direction does not affect the result.
            For li = sTextList.Count - 1 To 0 Step -1
                If sTextList(li).Contains(sTextToFind) Then
                    sTextList(li) = sTextList(li).Replace(sTextToFind, sNewText)
                End If
            Next

            ' Lines are rewritten with the writer's newline, so the original line endings are not
            ' kept.
            Using sw As StreamWriter = New StreamWriter(NewTmpFile)
                For Each s As String In sTextList
                    sw.WriteLine(s)
                Next
            End Using

            Return NewTmpFile

        Catch ex As Exception
            ' Any read or write error yields an empty string, which callers must check before
            ' using it as a path.
            Return String.Empty
        End Try

    End Function

    Sub SqlServerScriptExecute(ByVal scriptPath As String, Optional ByVal database As String = "master")

        Dim sConnString As String = DatabaseRoutines.SQLServerConnectionStringNoProviderNoDatabase()
        ' With the default "master", no database is appended, and the connection uses the default
        ' from the base string.
        If database <> "master" Then sConnString = sConnString & ";database=" & database
        Dim cn As New SqlConnection(sConnString)
        Dim cm As SqlCommand
        Dim file As StreamReader = Nothing
        Dim line As String

        ' Open happens before the Try, so a connection failure reaches the caller instead of being
        ' swallowed.
        cn.Open()

        Try

            file = New StreamReader(scriptPath)
            Dim sSql As New StringBuilder

            Do
                line = file.ReadLine()
                ' The trimmed, upper-cased copy is only used for tests; the untouched line is what
                ' gets appended. A comment is skipped only when it starts with "-- " followed by a
                ' space.
                Dim sLine As String = UCase(Trim(line))
                If sLine Is Nothing Or sLine.StartsWith("-- ") Then
                    ' ignore nil or comment lines
                ElseIf sLine = "GO" Then
                    If sSql.Length > 0 Then
                        ' This checks the raw, non-upper-cased batch, so a lowercase "create
                        ' database" takes the transactional path. SQL Server refuses these
                        ' database statements inside a user transaction.
                        If sSql.ToString.Contains("DROP DATABASE") Or sSql.ToString.Contains("CREATE DATABASE") Or sSql.ToString.Contains("ALTER DATABASE") Then
                            UpdateTextBox("RunSqlServerScript: going to run Sql outside of transaction control: " & Environment.NewLine & sSql.ToString)
                            cm = cn.CreateCommand
                            cm.Transaction = Nothing
                            cm.CommandType = CommandType.Text
                            cm.CommandText = sSql.ToString
                            Try
                                cm.ExecuteNonQuery()
                            Catch ex As SqlException
                                UpdateTextBox("Sql Exception:  " & ex.Message & vbNewLine & ex.ToString)
                            Catch ex As Exception
                                UpdateTextBox("Exception:  " & ex.Message & vbNewLine & ex.ToString)
                            Finally
                                ' Clearing in Finally keeps a failed batch's text out of the next
                                ' batch.
                                sSql.Clear()
                            End Try
                        Else
                            UpdateTextBox("RunSqlServerScript: going to run Sql: " & Environment.NewLine & sSql.ToString)
                            ' Each batch gets its own transaction. A failure is logged and the
                            ' loop goes on with the next batch.
                            Dim transaction As SqlTransaction = cn.BeginTransaction
                            cm = cn.CreateCommand
                            cm.Transaction = transaction
                            cm.CommandType = CommandType.Text
                            cm.CommandText = sSql.ToString
                            Try
                                cm.ExecuteNonQuery()
                                transaction.Commit()
                            Catch ex As SqlException
                                ' A message with this text is only logged, and Rollback is not
                                ' called.
                                If ex.Message.Contains("The transaction is rolled back.") Then
                                    UpdateTextBox("Ignored Sql Exception:  " & ex.Message)
                                Else
                                    ' Connection is Nothing once the transaction has ended, so
                                    ' Rollback is only tried on a transaction that is still open.
                                    If transaction.Connection IsNot Nothing Then transaction.Rollback()
                                    UpdateTextBox("Sql Exception: " & ex.Message & vbNewLine & ex.ToString)
                                End If
                            Catch ex As Exception
                                If transaction.Connection IsNot Nothing Then transaction.Rollback()
                                UpdateTextBox("Exception: " & ex.Message & vbNewLine & ex.ToString)
                            Finally
                                sSql.Clear()
                            End Try
                        End If
                    End If
                Else
                    If sSql.Length > 0 Then
                        sSql.Append(vbNewLine & line)
                    Else
                        sSql.Append(line)
                    End If
                End If
            Loop Until line Is Nothing

            ' Text after the last GO runs here as a final batch, always inside a transaction, even
            ' if it holds a database statement.
            If sSql.Length > 0 Then
                UpdateTextBox("RunSqlServerScript: going to run Sql: " & Environment.NewLine & sSql.ToString)
                Dim transaction As SqlTransaction = cn.BeginTransaction
                cm = cn.CreateCommand
                cm.Transaction = transaction
                cm.CommandType = CommandType.Text
                cm.CommandText = sSql.ToString
                Try
                    cm.ExecuteNonQuery()
                    transaction.Commit()
                Catch ex As SqlException
                    If ex.Message.Contains("The transaction is rolled back.") Then
                        UpdateTextBox("Ignored Sql Exception:  " & ex.Message)
                    Else
                        If transaction.Connection IsNot Nothing Then transaction.Rollback()
                        UpdateTextBox("Sql Exception:  " & ex.Message & vbNewLine & ex.ToString)
                    End If
                Catch ex As Exception
                    If transaction.Connection IsNot Nothing Then transaction.Rollback()
                    UpdateTextBox("Exception:  " & ex.Message & vbNewLine & ex.ToString)
                End Try
                sSql.Clear()
            End If

        Catch aex As ApplicationException
            ' Only ApplicationException reaches the caller. Any other error ends the sub quietly,
            ' and the remaining batches are skipped.
            Throw
        Catch ex As Exception
            ' do nothing
        Finally
            ' Only the reader is closed here.
            If file IsNot Nothing Then file.Close()
        End Try

    End Sub

    Sub UnblockSqlServerPort1433(ByVal VersionInstance As String)

        Try
            Dim Args() As String = System.Environment.GetCommandLineArgs()
            Dim sDbStringNoProv = DatabaseRoutines.SQLServerConnectionStringNoProviderNoDatabase()
            Dim cn = New SqlConnection(sDbStringNoProv)
            Dim cm As SqlCommand
            cn.Open()
            ' The fixed value '1433' goes to TcpPort as a string. The key path comes in as a
            ' parameter built from VersionInstance.
            Dim r = "EXEC master..xp_regwrite @rootkey='HKEY_LOCAL_MACHINE', @key=@key, @value_name='TcpPort', @type='REG_SZ', @value='1433'"
            cm = cn.CreateCommand
            cm.Transaction = Nothing
            cm.CommandType = CommandType.Text
            cm.CommandText = r
            ' An example path is SOFTWARE\Microsoft\Microsoft Sql
            ' Server\<VersionInstance>\MSSqlServer\SuperSocketNetLib\Tcp\IPAll.
            cm.Parameters.AddWithValue("@key", "SOFTWARE\Microsoft\Microsoft Sql Server\" & VersionInstance & "\MSSqlServer\SuperSocketNetLib\Tcp\IPAll")
            cm.ExecuteNonQuery()
            cm.Dispose()
            cn.Close()
            cn.Dispose()
        Catch ex As Exception
            ' do nothing
        End Try

    End Sub

End Module
