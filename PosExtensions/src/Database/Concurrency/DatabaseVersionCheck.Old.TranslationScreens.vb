' Applies one-off upgrade steps to the SQL Server database by running schema and data statements.
' Most statements go through mAdo.SqlExecuteAsync, but the duplicate scan opens its own
' connections from ConnectionString.ConnString(False). Every method wraps its work in Try/Catch
' and passes failures to ErrorLog, so a failed step still returns a completed task and the caller
' goes on to its next step.
Imports System.Data.SqlClient
Imports PosExtensions.Database
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
#Region "2023"
    Private Async Function ResetUsersLanguageIDToZero() As Task
        Try
            ' There is no Where clause, so every user row gets LanguageId 0.
            Await mAdo.SqlExecuteAsync("Update Users Set LanguageId = 0")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function UpdateOrderEntryNameButtonSetting() As Task
        Try
            ' Rows are matched by SettingKey only, so if no row has that key nothing changes and
            ' no error is raised.
            Await mAdo.SqlExecuteAsync("Update LocationSettingsBoolean Set LocationSettingsTypeId=47,SettingValue=1 Where SettingKey='OrderEntryScreenNameButton'")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function AddEmailMessagesTable() As Task
        Try
            ' Create Table fails if EmailMessages already exists, and that error is only logged.
            ' IsSynced defaults to 0 and RowGuid to a new GUID when an insert leaves them out.
            await mAdo.SqlExecuteAsync("Create Table EmailMessages(Id Int Identity Primary Key, " &
                "TimeStamp DateTime2, Subject NVarChar(255), Message NVarChar(Max), " &
                "Email NVarChar(255), SentBy Int, IsSent Bit, StoreId NVarChar(36), " & 
                "IsSynced Bit Default 0, RowGuid UniqueIdentifier Default NewId())")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function UpdateTranslationScreenIDsAndRemoveDuplicates As Task
        Try
            ' Existing screen 1 rows are moved to 0 first, so they are not mixed into the new
            ' group that the next statement builds under 1.
            Const sql = "Update ForeignLanguages Set ScreenId=0 Where ScreenId=1"
            Await mAdo.SqlExecuteAsync(sql)
            ' For example, ScreenId 31 becomes 1, while 36 and 41 fall outside the listed values
            ' and ranges.
            Const sql2 = "Update ForeignLanguages Set ScreenId=1 Where (ScreenId=10) Or (ScreenId=13) Or " & 
                "(ScreenId=40) Or (ScreenId >=29 And ScreenId<=35) Or (ScreenId >=42 And ScreenId<=48)"
            await mAdo.SqlExecuteAsync(sql2)
            ' After this only two values remain: 1 for the listed screens and 0 for every other
            ' row, including the former screen 1 rows.
            Const sql3 = "Update ForeignLanguages Set ScreenId=0 Where ScreenId<>1"
            Await mAdo.SqlExecuteAsync(sql3)
            ' The sort does not decide which rows count as duplicates; the inner query finds them
            ' by exact text match.
            Const sql4 = "Select ForeignLanguageId, EnglishText From ForeignLanguages Order By EnglishText"
            Dim reader As SqlDataReader
            Using dbCon = New SqlConnection(ConnectionString.ConnString(False))
                dbCon.Open()
                Using dbCom = New SqlCommand(sql4, dbCon)
                    reader = Await dbCom.ExecuteReaderAsync
                    Do While Await reader.ReadAsync
                        Dim sql5 = "Select EnglishText From ForeignLanguages Where EnglishText=@EnglishText And ForeignLanguageId <> @ForeignLanguageId Order By ForeignLanguageId"
                        Dim reader2 As SqlDataReader
                        ' A second connection is needed because the outer connection is still busy
                        ' with its open reader.
                        Using dbCon2 = New SqlConnection(ConnectionString.ConnString(False))
                            dbCon2.Open()
                            Using dbCom2 = New SqlCommand(sql5, dbCon2)
                                dbCom2.Parameters.AddWithValue("@EnglishText", reader("EnglishText"))
                                dbCom2.Parameters.AddWithValue("@ForeignLanguageId", reader("ForeignLanguageId"))
                                reader2 = dbCom2.ExecuteReader
                                Do While reader2.Read
                                    ' The outer row is deleted once per other row with the same
                                    ' text; repeats after the first delete remove nothing. For
                                    ' example, if ids 5 and 9 are both "Save", reading 5 finds 9
                                    ' and deletes 5, then reading 9 finds no partner, so one row
                                    ' per text survives.
                                    Dim sql6="Delete From ForeignLanguages Where ForeignLanguageId = " & reader("ForeignLanguageId")
                                    Await mAdo.SqlExecuteAsync(sql6)
                                Loop
                                reader2.Close()
                                dbCom2.Dispose()
                                dbCon2.Close
                                dbCon2.Dispose()
                            End Using
                        End Using
                    Loop
                    dbCom.Dispose()
                    reader.Close()
                    dbCon.Close()
                    dbCon.Dispose()
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Add an Identity column to a table
    ''' </summary>
    ''' <param name="tableName">Name of the table to add column to</param>
    ''' <param name="columnName">Name of the column (integer primary key auto increment))</param>
    ''' <returns>Nothing</returns>
    Public Async Function AddAutonumberColumn(ByVal tableName As String, ByVal columnName As String) As Task
        Try
            ' Closing brackets are doubled so each name stays inside its [] quoting, so a]b
            ' becomes [a]]b]. The statement fails, and the error is logged, if the column exists
            ' or the table already has a primary key.
            Await mAdo.SqlExecuteAsync("Alter Table [" & Replace(tableName, "]", "]]") & "] Add [" & Replace(columnName, "]", "]]") & "] INT IDENTITY PRIMARY KEY")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Add a boolean column to the table
    ''' </summary>
    ''' <param name="tableName">Name of the table to add column to</param>
    ''' <param name="columnName">Name of the column (bit column)</param>
    ''' <returns>Nothing</returns>
    Public Async Function AddBooleanField(ByVal tableName As String, ByVal columnName As String) As Task
        Try
            ' Returns early when the column already exists, so running this again changes nothing.
            If await DatabaseHelpers.ColumnExists(tableName, columnName) then exit function
            ' The new BIT column is nullable with no default, so existing rows hold NULL.
            await mAdo.SqlExecuteAsync("Alter Table [" & Replace(tableName, "]", "]]") & "] Add [" & Replace(columnName, "]", "]]") & "] BIT")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
#End Region
End Class
End Namespace
