' Legacy one-off upgrade steps for DatabaseVersionCheck. Each step sends one SQL update, delete,
' schema change or table drop through the shared mAdo helper. Every step catches any exception and
' writes it to ErrorLog instead of rethrowing, so the awaiting caller carries on.
' DeleteLocationSetting maps a one-letter type code to its LocationSettings table, then deletes by
' key.
Imports SettingsHelpers

Imports PosExtensions.Adoinfo

Namespace Database.Concurrency

    Partial Public Class DatabaseVersionCheck

        Private Async Function ChangeItemTypesTableSetTakeOutChargeIsOptional() As Task

            ' Exceptions are logged rather than rethrown, so awaiting this task does not fault.
            Try

                Await mAdo.SqlExecuteAsync("Update ItemTypes Set IsOptional = 1 Where ItemTypeId = 15")

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex)

            End Try

        End Function


        Private Async Function ChangeRemotePrinterLocationTypeTypeDescription() As Task

            Try

                ' REPLACE rewrites the substring wherever it appears in any description, and a
                ' rerun changes nothing once no 'Remote Printer' text remains.
                Await mAdo.SqlExecuteAsync("Update LocationSettingsTypes Set SettingTypeDesc = REPLACE(SettingTypeDesc, 'Remote Printer', 'Prep Printer')")

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex)

            End Try

        End Function


        Private Async Function ChangeSeatingChartDesignerPermissionToBoolean() As Task

            Try

                Await mAdo.SqlExecuteAsync("Alter Table Permissions Alter Column SeatingChartDesigner Bit")

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex)

            End Try

        End Function


        Private Async Function ClearPizzaDiscountAssignments() As Task

            Try

                Await mAdo.SqlExecuteAsync("Delete From DiscountAssignments Where MenuType = 2")

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex)

            End Try

        End Function


        Private Async Function DeletePCchargeCashiersTable() As Task

            Try

                ' Checking first means the drop runs only when the table exists, so repeating this
                ' step is harmless.
                If Await DatabaseVersionCheck.TableExists("PCChargeCashiers") Then

                    Await DropTable("PCChargeCashiers")

                End If

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex)

            End Try

        End Function


        Private Async Function DeleteLocationSetting(settingType As String, settingKey As String) As Task

            Try

                Dim sql As String = ""
                ' Doubling apostrophes keeps the key inside its quoted SQL literal: it's becomes
                ' it''s.
                Dim safeKey As String = Replace(settingKey, "'", "''")

                ' Lowercasing makes the code case-insensitive, so "N" also selects
                ' LocationSettingsNumeric. A Nothing settingType throws here and is caught and
                ' logged below.
                Select Case settingType.ToLower

                    Case "s"

                        sql = "Delete From LocationSettingsStrings Where SettingKey = '" & safeKey & "'"

                    Case "n"

                        sql = "Delete From LocationSettingsNumeric Where SettingKey = '" & safeKey & "'"

                    Case "b"

                        sql = "Delete From LocationSettingsBoolean Where SettingKey = '" & safeKey & "'"

                    Case "d"

                        sql = "Delete From LocationSettingsDate Where SettingKey = '" & safeKey & "'"

                    Case "t"

                        sql = "Delete From LocationSettingsTime Where SettingKey = '" & safeKey & "'"

                End Select

                Await mAdo.SqlExecuteAsync(sql)

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex)

            End Try

        End Function

    End Class

End Namespace
