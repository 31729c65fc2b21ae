' Database upgrade steps that add a Rewards settings group and a RewardsRules table, rebuild the
' PrepTickets table, and rebuild the prep printer device settings table from registry and settings
' values. Each step runs inside its own Try block and only logs an exception, so a failure partway
' through leaves whatever was already saved or created in place, and the caller sees a normal
' return. Schema changes go through raw SQL, either on the context's Database or through the
' shared mAdo helper, while new rows go through an AppDBContext. The prep steps await TableExists
' and DropTable first, so running them again replaces the tables rather than failing on an
' existing one.
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Utilities

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    ''' <summary>
    ''' Inserts the Rewards settings category, then its eight settings, then creates RewardsRules.
    ''' The category is saved on its own first because its identity Id only exists after
    ''' SaveChangesAsync, and every setting row needs that value. The settings are committed before
    ''' the CREATE TABLE runs, so if the table step throws, the settings remain and the error is
    ''' only logged.
    ''' </summary>
    Private Async Function AddRewardsSettings() As Task
        Try
            Using dbc As New AppDBContext
                Dim Setting As New LocationSettingsType
                Setting.ParentCategoryId = 0
                Setting.IsSynced = False
                Setting.SettingTypeDesc = "Rewards"
                Setting.StoreId = String.Empty
                Setting.RowGuid = Guid.NewGuid
                dbc.LocationSettingsTypes.Add(Setting)
                Await dbc.SaveChangesAsync
                ' Id is filled in by the first save; the value copied onto the tracked entity here
                ' is written back by the second save along with the settings.
                Setting.LocationSettingsTypeId = Setting.Id
                dbc.BooleanSettings.Add(New LocationSettingsBoolean With {.RowGuid = Guid.NewGuid, .Description = "Set to yes to enable the rewards cloud service and display the rewards button on the order entry screen", .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = Setting.LocationSettingsTypeId, .SettingKey = "RewardsEnabled", .SettingValue = False})
                dbc.StringSettings.Add(New LocationSettingsString With {.RowGuid = Guid.NewGuid, .Description = "Enter the rewards cloud service url", .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = Setting.LocationSettingsTypeId, .SettingKey = "RewardsServiceUrl", .SettingValue = "https://rewards.example"})
                dbc.NumericSettings.Add(New LocationSettingsNumeric With {.RowGuid = Guid.NewGuid, .Description = "Set to zero to issue points based on amount spent or 1 to issue points based on menu item point value", .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = Setting.LocationSettingsTypeId, .SettingKey = "RewardsMethod", .SettingValue = 0})
                dbc.NumericSettings.Add(New LocationSettingsNumeric With {.RowGuid = Guid.NewGuid, .Description = "Enter the amount that the customer must spend for each point issued", .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = Setting.LocationSettingsTypeId, .SettingKey = "RewardsAmountPerPoint", .SettingValue = 0})
                dbc.BooleanSettings.Add(New LocationSettingsBoolean With {.RowGuid = Guid.NewGuid, .Description = "Set to yes to deduct the tax from the order total before calculating the point value", .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = Setting.LocationSettingsTypeId, .SettingKey = "RewardsDeductTax", .SettingValue = False})
                dbc.BooleanSettings.Add(New LocationSettingsBoolean With {.RowGuid = Guid.NewGuid, .Description = "Set to yes to deduct the surcharge from the order total before calculating the point value", .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = Setting.LocationSettingsTypeId, .SettingKey = "RewardsDeductSurcharge", .SettingValue = False})
                dbc.BooleanSettings.Add(New LocationSettingsBoolean With {.RowGuid = Guid.NewGuid, .Description = "Set to yes to deduct the delivery charge from the order total before calculating the point value", .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = Setting.LocationSettingsTypeId, .SettingKey = "RewardsDeductDeliveryCharge", .SettingValue = False})
                dbc.BooleanSettings.Add(New LocationSettingsBoolean With {.RowGuid = Guid.NewGuid, .Description = "Set to yes to deduct mandatory gratuities from the order total before calculating the point value", .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = Setting.LocationSettingsTypeId, .SettingKey = "RewardsDeductGratuities", .SettingValue = False})
                Await dbc.SaveChangesAsync
                Dim q As String
                q = "Create Table RewardsRules (Id Int Identity Primary Key, " &
                    "RuleDate DateTime2(7), " &
                    "Amount Float, " &
                    "StoreId NVarChar(36), " &
                    "RowGuid UniqueIdentifier Default NewId(), " &
                    "IsSynced Bit Default 0, " &
                    "MerchantId NVarChar(36))"
                ' The table is created with raw SQL outside the model; RowGuid and IsSynced have
                ' server-side defaults, so inserts can leave them out.
                Await dbc.Database.ExecuteSqlCommandAsync(q)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Recreates PrepTickets from scratch, discarding any rows it held, then sets ReprintCount to 1
    ''' on every existing PrepTicketLog row.
    ''' </summary>
    Private Async Function AddPrepTicketServerLog() As Task
        Try
            ' Dropping first lets this step run again without failing on an existing table.
            If Await TableExists("PrepTickets") = True Then Await DropTable("PrepTickets")
            Await mAdo.SqlExecuteAsync("Create Table PrepTickets (Id Int Identity Primary Key, " &
                "TimeDateStamp DateTime2(7), " &
                "TicketId Int, " &
                "PrepPrinterId Int, " &
                "PrepText NVarChar(Max), " &
                "IsPrinted Bit Default 0, " &
                "StoreId NVarChar(36), " &
                "IsSynced Bit Default 0, " &
                "MerchantId NVarChar(36), " &
                "RowGuid UniqueIdentifier Default NewId())")
            'Set reprint count as printed
            Await mAdo.SqlExecuteAsync("Update PrepTicketLog Set ReprintCount = 1")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Drops both prep printer tables and builds a fresh PrepPrinterDeviceSettings table, then
    ''' fills it with one row per printer slot from 1 to 10. A row is added for every slot, whether
    ''' or not a printer is configured there.
    ''' </summary>
    Private Async Function FixPrepPrinterSettingsTable() As Task
        Try
            If Await TableExists("PrepPrinterSettings") = True Then Await DropTable("PrepPrinterSettings")
            If Await TableExists("PrepPrinterDeviceSettings") = True Then Await DropTable("PrepPrinterDeviceSettings")
            Await mAdo.SqlExecuteAsync("Create Table PrepPrinterDeviceSettings (Id Int Identity Primary Key, " &
                       "PrepPrinterId Int, " &
                       "IsEnabled Bit, " &
                       "PrinterName NVarChar(200), " &
                       "FriendlyName NVarChar(50), " &
                       "PrinterType Int, " &
                       "FontSize Int, " &
                       "LineFeedCutCommand NVarChar(50), " &
                       "PostPrintCommand NVarChar(50), " &
                       "SeparateLineFeedCutCommand Bit, " &
                       "CodePage Int, " &
                       "StoreId NVarChar(36), " &
                       "IsSynced Bit Default 0, " &
                       "MerchantId NVarChar(36), " &
                       "RowGuid UniqueIdentifier Default NewId())")

            'Migrate existing data from peripheral printer configuration into local settings
            Using dba As New AppDBContext
                Dim x As Integer
                ' Each slot reads its own registry key, made from Peripherals\RemotePrinter plus
                ' the slot number, for example Peripherals\RemotePrinter4 for slot 4.
                For x = 1 To 10
                    Dim CodePage As String = RegistryHelpers.RegRead("Peripherals\RemotePrinter" & x, "PrinterCodePage")
                    ' A missing or non-numeric code page becomes 0, which the CodePage assignment
                    ' below then converts to an Integer.
                    If Microsoft.VisualBasic.Information.IsNumeric(CodePage) = False Then CodePage = 0
                    With dba.PrepPrinterDeviceSettings
                        Dim Setting As New PrepPrinterDeviceSetting
                        Dim n As String
                        Setting.PrepPrinterId = x
                        Setting.IsEnabled = PrepPrinterEnabled(x)
                        Setting.PrinterName = PrepPrinterName(x)
                        With Setting
                            ' Only slots 1 to 5 have a stored alias setting, whose default is an
                            ' empty string. For example, slot 3 reads PrepPrinter3Alias, while
                            ' slot 7 uses its printer name as the friendly name.
                            If x <= 5 Then
                                n = Await MiscUtilities.GetString("PrepPrinter" & x & "Alias", "")
                            Else
                                n = Setting.PrinterName
                            End If
                        End With
                        Setting.FriendlyName = n
                        Setting.PrinterType = ReceiptPrinter.PrepPrinterMode(x)
                        Setting.LineFeedCutCommand = RegistryHelpers.RegRead("Peripherals\RemotePrinter" & x, "LineFeedCut")
                        Setting.PostPrintCommand = RegistryHelpers.RegRead("Peripherals\RemotePrinter" & x, "PostPrintCommand")
                        Setting.SeparateLineFeedCutCommand = PrepPrinterSeparateLineFeedCut(x)
                        Setting.CodePage = CodePage
                        Setting.IsSynced = False
                        Setting.RowGuid = Guid.NewGuid
                        .Add(Setting)
                    End With
                Next

                ' The rows are only written when the new table has the FontSize column. FontSize
                ' itself is never assigned in this loop.
                If Await ColumnExists("PrepPrinterDeviceSettings", "FontSize") = True Then
                    Await dba.SaveChangesAsync
                End If

                'Remove legacy prep printer aliases
                Dim i As Integer
                ' This must run after the loop, because slots 1 to 5 read these alias settings
                ' above. It runs whether or not the rows were saved.
                For i = 1 To 5
                    Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'PrepPrinter" & i & "Alias'")
                Next
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
End Namespace
