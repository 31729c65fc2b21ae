' Database upgrade steps for this class, grouped by the schema version they belong to: reading the
' stored version number, adding a cash discount column, inserting two end-of-day report rows,
' renaming a settings category and replacing empty report definitions. Every method wraps its
' whole body in a Try block that passes any exception to WriteErrorLog rather than rethrowing it.
' A failed step therefore ends quietly, and the caller gets no error back.
Imports PosExtensions.Common
Imports PosExtensions.Database.Common
Imports SettingsHelpers.BaseActiveConnection
Imports DataTablePair = System.Tuple(Of String, Byte())
Imports PosExtensions.Reporting
Imports SettingsHelpers
Imports SettingsHelpers.OperatingSystem
Imports SqlData = System.Data

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck 

#Region " Version 440 "

    ''' <summary>
    ''' Returns the SettingValue of the last row read, or 0 when no row matches or any error occurs.
    ''' </summary>
    Private Async Function GetDatabaseVersion() As Task(Of Integer)
        Dim DbVersion As Integer = 0
        Try
            Dim DataReader As SqlData.SqlClient.SqlDataReader

            Dim Sql As String = "Select SettingValue From LocationSettingsNumeric Where SettingKey = 'DatabaseVersion'"
            Using NewConnection As New SqlData.SqlClient.SqlConnection(ConnectionString.ConnString(False))
                NewConnection.Open()

                Using Cmd As SqlData.SqlClient.SqlCommand = New SqlData.SqlClient.SqlCommand(Sql, NewConnection)
                    DataReader = Await Cmd.ExecuteReaderAsync()
                    Using DataReader
                        ' The loop overwrites DbVersion on each row, so if two rows had the key,
                        ' the later one in read order would win.
                        Do While Await DataReader.ReadAsync
                            ' The Object value is converted implicitly to Integer. A NULL value
                            ' cannot be converted, so it throws, and the Catch block turns that
                            ' into 0.
                            DbVersion = DataReader.Item("SettingValue")
                        Loop

                        Cmd.Dispose()
                        DataReader.Close()
                        NewConnection.Close()
                        NewConnection.Dispose()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' Reset to 0 so that a value read before the failure is not returned.
            DbVersion = 0
        End Try
        Return DbVersion
    End Function

#End Region

#Region " Version 451 "

    Private Async Function AddTransactionsCashDiscountField() As Task
        Try
            ' Only the 5000 highest TransactionIds get CashDiscount set to 0. This statement
            ' leaves older rows untouched.
            Await AddDoubleColumn("Transactions", "CashDiscount")

            Await mAdo.SqlExecuteAsync("UPDATE Transactions " &
                  "SET CashDiscount = 0 " &
                  "WHERE TransactionId " &
                  "IN (SELECT TOP 5000 TransactionId FROM Transactions ORDER BY " &
                  "TransactionId DESC) ")
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

#End Region

#Region " Version 453 "

    Private Async Function InsertCompsEndOfDayReportDefinition() As Task
        Try
            ' The fixed value 17 is used as the report id, the button position and the image id.
            ' If the table rejects a repeated row, the error is logged and not rethrown.
            Dim Sql As String = "Insert Into EndOfDayReports (ReportId, ReportName, ButtonPosition, ButtonImageId, " &
                    "AutoPrintEndOfDay, Disable) Values (17, 'COMPS BY ITEM TYPE', 17, 17, 0, 0)"

            Await mAdo.SqlExecuteAsync(Sql)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function InsertLineItemDiscountsEndOfDayReportDefinition() As Task
        Try
            ' Same pattern as the report 17 insert, using 18 for the id, position and image.
            Dim Sql As String = "Insert Into EndOfDayReports (ReportId, ReportName, ButtonPosition, ButtonImageId, " &
                    "AutoPrintEndOfDay, Disable) Values (18, 'LINE ITEM DISCOUNTS', 18, 18, 0, 0)"

            Await mAdo.SqlExecuteAsync(Sql)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

#End Region

#Region " Version 459 "

    Private Async Function RenameIngredientAbbreviationsLocationType() As Task
        Try
            ' The N prefixes make these Unicode string literals. The row is renamed in place, and
            ' its ParentCategoryId is set to 0.
            Dim Sql As String = "Update LocationSettingsTypes Set SettingTypeDesc=N'Online Ordering', " &
                    "ParentCategoryId=0 Where SettingTypeDesc=N'Ingredient Abbreviations'"

            Await mAdo.SqlExecuteAsync(Sql)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

#End Region

#Region " Version 460 "

    ''' <summary>
    ''' Scans every report definition and overwrites those that are NULL, blank or contain "Empty
    ''' Report" with the text of TestReport.
    ''' </summary>
    Private Async Function ReplaceEmptyReportDefinitions() As Task
        Try
            Dim Sql As String = "Select * From ReportDefinitions"
            Using NewConnection As New SqlData.SqlClient.SqlConnection(ConnectionString.ConnString(False))
                NewConnection.Open()
                Dim DataReader As SqlData.SqlClient.SqlDataReader

                Using Cmd As SqlData.SqlClient.SqlCommand = New SqlData.SqlClient.SqlCommand(Sql, NewConnection)
                    DataReader = Await Cmd.ExecuteReaderAsync()
                    Using DataReader

                        Do While Await DataReader.ReadAsync
                            ' NULL is mapped to an empty string so that the blank check below
                            ' catches it.
                            Dim ReportDef As String = If(Not IsDBNullStd(DataReader.Item("ReportDefinition")),
                                         DataReader.Item("ReportDefinition"),
                                         String.Empty)
                            ' For example, a value of "   " trims to length 0 and is replaced.
                            ' Text containing "Empty Report" anywhere is replaced as well.
                            If Strings.InStr(ReportDef, "Empty Report") > 0 Or Strings.Len(Strings.Trim(ReportDef)) = 0 Then
                                Sql = "Update ReportDefinitions Set ReportDefinition = @ReportDefinition " &
                                      "Where ReportDefinitionID = @ReportDefinitionID"

                                ' Each update opens its own connection because the first
                                ' connection is busy with the open reader. Without multiple active
                                ' result sets, it cannot run a second command.
                                Using UpdateConnection As New SqlData.SqlClient.SqlConnection(ConnectionString.ConnString(False))
                                    UpdateConnection.Open()
                                    Using UpdateCmd As New SqlData.SqlClient.SqlCommand(Sql, UpdateConnection)
                                        UpdateCmd.Parameters.AddWithValue("@ReportDefinition", TestReport.ToString)
                                        UpdateCmd.Parameters.AddWithValue("@ReportDefinitionID", DataReader.Item("ReportDefinitionID"))
                                        Await UpdateCmd.ExecuteNonQueryAsync()
                                    End Using
                                End Using
                            End If
                        Loop

                        Cmd.Dispose()
                        DataReader.Close()
                        NewConnection.Close()
                        NewConnection.Dispose()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' An error stops the scan at that row. Rows already updated keep their new text, since
            ' each update commits on its own connection.
            WriteErrorLog(ex)
        End Try
    End Function

#End Region

End Class
End Namespace
