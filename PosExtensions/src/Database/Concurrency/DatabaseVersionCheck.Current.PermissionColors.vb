' Schema and data upgrade steps for the database version check, each an async function that
' returns True on success, or logs the exception and returns False, so the caller can tell whether
' a step finished. The steps add schedule time columns and a permission color column, give
' existing permissions random colors, register prep printers 11 and 12 with matching menu flag
' columns, clear beverage forcing on order types, and insert a table management button.
' AddPermissionColors writes to ColorCode, which AddScheduleDateTimeFields creates, so that step
' must run first.
Imports LormeTia
Imports PosExtensions.Common.DbHelpers
Imports SettingsHelpers
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports PosExtensions.Database.Ingredients
Imports PosExtensions.Common

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck


    Private Async Function AddScheduleDateTimeFields() As Task(Of Boolean)
        Try
            Using db = New AppDBContext
                Await AddDateField("Schedule", "StartTime")
                Await AddDateField("Schedule", "EndTime")
            End Using

            ' The 25-character width holds every name in the AddPermissionColors list; the
            ' longest, DarkOliveGreen, has 14 characters.
            Await AddNVarCharField("Permissions", "ColorCode", 25)

            Return True
        Catch ex As Exception
            ' The exception is not rethrown; the False result is the only sign of failure the
            ' caller gets.
            WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Private Async Function AddPermissionColors() As Task(Of Boolean)
        Try
            ' There are 14 entries, and Indigo appears twice, so it is picked twice as often as
            ' any other name.
            Dim colors = {"DimGray", "DarkOliveGreen", "DarkSlateGray", "DarkSlateBlue",
     "DarkGoldenrod", "Indigo", "DarkOrange", "DarkMagenta", "Indigo", "MidnightBlue",
     "SlateBlue", "SlateGray", "Peru", "Navy"}

            Dim generator As New Random()

            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                Dim cnt = 0
                Dim dr As SqlDataReader

                Dim sql As String = "Select PermissionId From Permissions"

                cn.Open()

                Using cmd As New SqlCommand(sql, cn)
                    dr = cmd.ExecuteReader()
                    While dr.Read()
                        ' Next(14) returns 0 to 13, always a valid index; each row gets its own
                        ' draw, so two permissions can share a color.
                        Dim randomIndex As Integer = generator.Next(colors.Count())
                        Dim randomItem As String = colors(randomIndex)

                        sql = "Update Permissions Set ColorCode = '" & randomItem & "' Where PermissionId = " & IntOrDefault(dr("PermissionId"), 0)
                        Await mAdo.SqlExecuteAsync(sql)
                        cnt += 1
                    End While
                    dr.Close()
                End Using

                ' An empty Permissions table gives False even though no error occurred.
                Return cnt > 0
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Private Async Function AddPrepPrinters11To12() As Task(Of Boolean)
        Try
            Using db As New AppDBContext
                ' For 11 and then 12, a disabled device row is staged in the context and the
                ' Prep11 or Prep12 flag column is ensured and cleared on both menu tables.
                For cnt = 11 To 12
                    db.PrepPrinterDeviceSettings.Add(New PrepPrinterDeviceSetting With {
                                                .CodePage = 0,
                                                .FontSize = 2,
                                                .PrinterName = "Prep Printer " & cnt,
                                                .FriendlyName = "Prep Printer " & cnt,
                                                .IsEnabled = False,
                                                .PrepPrinterId = cnt,
                                                .LineFeedCutCommand = String.Empty,
                                                .PostPrintCommand = String.Empty,
                                                .RowGuid = Guid.NewGuid,
                                                .SeparateLineFeedCutCommand = False,
                                                .PrinterType = Devices.Printers.PrepTicketServer.ePrinterDeviceType.Standard
                                            })
                    ' Checking first lets the step run again without failing on a column that
                    ' already exists.
                    If Not Await DatabaseHelpers.ColumnExists("RegularMenu", "Prep" & cnt) Then
                        Await AddBooleanField("RegularMenu", "Prep" & cnt)
                    End If
                    ' Every row gets 0, so existing menu items start unassigned to the new
                    ' printer.
                    Await mAdo.SqlExecuteAsync("Update RegularMenu Set Prep" & cnt & " = 0")

                    If Not Await DatabaseHelpers.ColumnExists("BarMenu", "Prep" & cnt) Then
                        Await AddBooleanField("BarMenu", "Prep" & cnt)
                    End If
                    Await mAdo.SqlExecuteAsync("Update BarMenu Set Prep" & cnt & " = 0")
                Next
                ' Staged device rows are saved only if their table exists; otherwise they are
                ' dropped when the context is disposed, while the column changes above stay.
                If Await TableExists("PrepPrinterDeviceSettings") Then
                    Await db.SaveChangesAsync()
                End If
            End Using

            Return True

        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Private Async Function ResetForceBeverageSelection() As Task(Of Boolean)
        Try
            ' Applies to every order type; there is no Where clause.
            Await mAdo.SqlExecuteAsync("Update OrderTypes Set ForceBeverageSelection = 0")
            Return True
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Private Async Function AddTableManagementButtonSetting() As Task(Of Boolean)
        Try
            ' The button goes at position 8 with a new GUID, an empty StoreId and IsSynced 0; no
            ' existence check is made, so running it again adds a second row.
            Await mAdo.SqlExecuteAsync("Insert Into uiTransactionButtons (ButtonPosition, Description, ButtonCaption, Disable, ButtonImageId, RowGuid, IsSynced, StoreId) " &
                                       "Values (8, 'TABLE MANAGEMENT', 'TABLE MANAGEMENT', 0, 0, NewId(), 0, '')")
            Return True
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class

End Namespace
