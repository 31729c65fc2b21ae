' Schema and data upgrade steps for prep printer device settings and the regular menu, run through
' the shared mAdo executor or an AppDBContext. FixPrepPrinterDeviceSettingsTable is the public
' entry point: when the PrepPrinterDeviceSettings table is absent it calls
' FixPrepPrinterSettingsTable and then adds and fills the FontSize column, after which it makes
' sure ten default printer rows exist. AddRegularMenuTimerFields separately adds the menu timer
' columns. Every method logs and swallows its exceptions, so a failing statement skips the rest of
' that method while the caller carries on.
Imports System.Threading.Tasks
Imports System.Data.Entity

Imports LormeTia
Imports SettingsHelpers


Namespace Database.Concurrency
    Partial Public Class DatabaseVersionCheck

        Private Async Function AddPrepPrinterDeviceSettingFontSizeField() As Task
            Try

                Dim sql As String = String.Empty

                ' The column must exist before the two updates below. Rows whose PrinterType is
                ' negative or null match neither update, so they keep whatever FontSize the new
                ' column gives them.
                Await AddIntegerField("PrepPrinterDeviceSettings", "FontSize")

                Await mAdo.SqlExecuteAsync("Update PrepPrinterDeviceSettings Set FontSize = 2 Where PrinterType > 0")

                Await mAdo.SqlExecuteAsync("Update PrepPrinterDeviceSettings Set FontSize = 56 Where PrinterType = 0")

                ' Removes the remote printer and prep ticket server setting keys; a key that is
                ' already gone simply matches no rows, so rerunning these deletes changes nothing.
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrinterMenuItemsWidth'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrinterMenuItemsHeight'")

                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrinterOptionalsWidth'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrinterOptionalsHeight'")

                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrinterHeaderWidth'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrinterHeaderHeight'")

                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrinterFooterHeight'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrinterFooterWidth'")

                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrinterRemoveAsterisks'")

                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'RemotePrinterQtyStart'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'RemotePrinterQtyEnd'")

                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrepTicketServerEnabled'")

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function


        Public Async Function FixPrepPrinterDeviceSettingsTable() As Task
            Try

                ' FontSize setup happens only in this branch, right after
                ' FixPrepPrinterSettingsTable, so databases that already have the table never get
                ' it from here.
                If Await TableExists("PrepPrinterDeviceSettings") = False Then
                    Await FixPrepPrinterSettingsTable()

                    Await AddPrepPrinterDeviceSettingFontSizeField()

                End If


                Using Context As New AppDBContext

                    Dim count As Integer

                    count = Await Context.PrepPrinterDeviceSettings.CountAsync

                    ' Any table with fewer than ten rows is wiped and reseeded. For example, with
                    ' 7 customised rows all 7 are lost and rows 1 to 10 are written fresh, while a
                    ' table with ten or more rows is left alone.
                    If count < 10 Then

                        ' The truncate runs through mAdo, outside the context, so it takes effect
                        ' before SaveChangesAsync inserts the new rows. The count was already read
                        ' above.
                        Await mAdo.SqlExecuteAsync("Truncate Table PrepPrinterDeviceSettings")

                        For x As Integer = 1 To 10

                            ' FriendlyName copies the PrinterName set just above in the same
                            ' initializer, e.g. "Prep Printer 3" for x = 3. Every seeded printer
                            ' starts disabled, with type 1 and code page 0.
                            Context.PrepPrinterDeviceSettings.Add(New PrepPrinterDeviceSetting With { _
                                                                  .PrepPrinterId = x, _
                                                                  .IsEnabled = False, _
                                                                  .PrinterName = "Prep Printer " & CStr(x), _
                                                                  .FriendlyName = .PrinterName, _
                                                                  .PrinterType = 1, _
                                                                  .LineFeedCutCommand = String.Empty, _
                                                                  .PostPrintCommand = String.Empty, _
                                                                  .SeparateLineFeedCutCommand = False, _
                                                                  .CodePage = 0, _
                                                                  .IsSynced = False, _
                                                                  .RowGuid = Guid.NewGuid()})

                        Next

                    End If

                    ' Inserts the ten new rows when seeding; otherwise the context holds no
                    ' changes and nothing is written.
                    Await Context.SaveChangesAsync

                End Using

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function


        Private Async Function AddRegularMenuTimerFields() As Task
            Try

                Await AddBooleanField("RegularMenu", "TimeBased")
                Await AddIntegerField("RegularMenu", "TimeInterval")

                ' Resets every RegularMenu row, not just new ones, so calling this again clears
                ' any timer settings saved since.
                Await mAdo.SqlExecuteAsync("Update RegularMenu Set TimeBased=0, TimeInterval=0")

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

    End Class
End Namespace
