' Keeps the location settings tables in step with the in-memory settings list.
' DoLocationSettingsCheck first runs the unused-settings deletion from DatabaseVersionCheck.
' CheckForNewSettings then walks each entry in _locationSettings.ListAllSettings and picks a table
' from the setting's data type. It asks LocationSettingExists whether the key is stored and, only
' if not, inserts it with its default value, category, description and help id. Errors are logged
' through WriteErrorLog and swallowed at each level rather than raised to the caller.
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.Database.Concurrency
Imports SettingsHelpers

Namespace Database
Public Class LocationSettingsUpdate
    ''' <summary>
    ''' Walks the settings in name order and turns each typed value into a string chosen by its data
    ''' type; a boolean becomes 1 or 0, the same form the inserts below use.
    ''' </summary>
    Private Shared Sub WriteSettings()

        For Each setting As LocationSettingsInfo In _locationSettings.ListAllSettings.OrderBy(Function(x) x.Name)

            Select Case setting.SettingType
                Case eLocationSettingDataType._boolean
                    Dim val As String = Math.Abs(CInt(setting.BooleanValue))

                Case eLocationSettingDataType._date
                    Dim val As String = setting.DateValue

                Case eLocationSettingDataType._numeric
                    Dim val As String = setting.NumericValue

                Case eLocationSettingDataType._registry
                    Dim val As String = setting.RegistryValue

                Case eLocationSettingDataType._string
                    Dim val As String = setting.StringValue

                Case eLocationSettingDataType._time
                    Dim val As String = setting.TimeValue

                Case Else
                    Dim val As String = setting.StringValue
            End Select


        Next


    End Sub

    ''' <summary>
    ''' Each data type has its own table. Registry settings and any type not listed fall through
    ''' Case Else to the boolean table. If the mapping throws, the error is logged and an empty name
    ''' is returned.
    ''' </summary>
    Private Shared Function LocationSettingTableNameFromSettingType(locationSettingType As eLocationSettingDataType) As String

        Try
            Select Case locationSettingType
                Case eLocationSettingDataType._boolean
                    Return "LocationSettingsBoolean"

                Case eLocationSettingDataType._date
                    Return "LocationSettingsDate"

                Case eLocationSettingDataType._numeric
                    Return "LocationSettingsNumeric"

                Case eLocationSettingDataType._string
                    Return "LocationSettingsStrings"

                Case eLocationSettingDataType._time
                    Return "LocationSettingsTime"
                Case Else
                    Return "LocationSettingsBoolean"
            End Select
        Catch ex As Exception
            WriteErrorLog(ex, "LocationSettingTableNameFromSettingType")
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Takes a raw integer and compares it against the eLocationSettingsCategory members, returning
    ''' the category's text name. Retail is the one case whose text differs from its member name,
    ''' giving RetailModule. An id that matches no member gives an empty string.
    ''' </summary>
    Private Shared Function LocationSettingCategoryFromId(id As Integer) As String
        Select Case id
            Case eLocationSettingsCategory.GeneralSettings
                Return "GeneralSettings"
            Case eLocationSettingsCategory.ReceiptPrinter
                Return "ReceiptPrinter"
            Case eLocationSettingsCategory.PrepPrinter
                Return "PrepPrinter"
            Case eLocationSettingsCategory.OrderEntry
                Return "OrderEntry"
            Case eLocationSettingsCategory.UserInterface
                Return "UserInterface"
            Case eLocationSettingsCategory.ReceiptSettings
                Return "ReceiptSettings"
            Case eLocationSettingsCategory.CustomText
                Return "CustomText"
            Case eLocationSettingsCategory.MenuItemPrinting
                Return "MenuItemPrinting"
            Case eLocationSettingsCategory.SuggestedGratuities
                Return "SuggestedGratuities"
            Case eLocationSettingsCategory.PrepPrintersMenuItems
                Return "PrepPrintersMenuItems"
            Case eLocationSettingsCategory.PrepPrintersModifiers
                Return "PrepPrintersModifiers"
            Case eLocationSettingsCategory.PrepPrinterSettings
                Return "PrepPrinterSettings"
            Case eLocationSettingsCategory.StoreInformation
                Return "StoreInformation"
            Case eLocationSettingsCategory.Security
                Return "Security"
            Case eLocationSettingsCategory.AutoLogout
                Return "AutoLogout"
            Case eLocationSettingsCategory.SettleScreen
                Return "SettleScreen"
            Case eLocationSettingsCategory.CurrencyPresets
                Return "CurrencyPresets"
            Case eLocationSettingsCategory.CloudService
                Return "CloudService"
            Case eLocationSettingsCategory.OnScreenClock
                Return "OnScreenClock"
            Case eLocationSettingsCategory.OnlineOrdering
                Return "OnlineOrdering"
            Case eLocationSettingsCategory.LabelPrinters
                Return "LabelPrinters"
            Case eLocationSettingsCategory.LabelPrinterSettings
                Return "LabelPrinterSettings"
            Case eLocationSettingsCategory.ManagerScreen
                Return "ManagerScreen"
            Case eLocationSettingsCategory.Employees
                Return "Employees"
            Case eLocationSettingsCategory.ServerBanking
                Return "ServerBanking"
            Case eLocationSettingsCategory.TimeClockSchedule
                Return "TimeClockSchedule"
            Case eLocationSettingsCategory.CardReader
                Return "CardReader"
            Case eLocationSettingsCategory.CardSpecifications
                Return "CardSpecifications"
            Case eLocationSettingsCategory.EndOfDay
                Return "EndOfDay"
            Case eLocationSettingsCategory.DrawerReset
                Return "DrawerReset"
            Case eLocationSettingsCategory.BarMenu
                Return "BarMenu"
            Case eLocationSettingsCategory.BarMenuSettings
                Return "BarMenuSettings"
            Case eLocationSettingsCategory.Retail
                Return "RetailModule"
            Case eLocationSettingsCategory.Deliveries
                Return "Deliveries"
            Case eLocationSettingsCategory.RegularMenu
                Return "RegularMenu"
            Case eLocationSettingsCategory.BarTabs
                Return "BarTabs"
            Case eLocationSettingsCategory.Discounts
                Return "Discounts"
            Case eLocationSettingsCategory.Reports
                Return "Reports"
            Case eLocationSettingsCategory.CallCenter
                Return "CallCenter"
            Case eLocationSettingsCategory.Database
                Return "Database"
            Case eLocationSettingsCategory.GiftCards
                Return "GiftCards"
            Case eLocationSettingsCategory.LoyaltyCards
                Return "LoyaltyCards"
            Case eLocationSettingsCategory.BarcodeScanner
                Return "BarcodeScanner"
            Case eLocationSettingsCategory.CreditCards
                Return "CreditCards"
            Case eLocationSettingsCategory.RemoteDisplay
                Return "RemoteDisplay"
            Case eLocationSettingsCategory.OrderEntryButtons
                Return "OrderEntryButtons"
            Case eLocationSettingsCategory.PhoneNumberFormat
                Return "PhoneNumberFormat"
            Case eLocationSettingsCategory.HotelInterface
                Return "HotelInterface"
            Case eLocationSettingsCategory.Mapping
                Return "Mapping"
            Case eLocationSettingsCategory.Rewards
                Return "Rewards"
            Case Else
                Return String.Empty
        End Select


    End Function

    ''' <summary>
    ''' Holds a setting key together with the table suffix it belongs to.
    ''' </summary>
    Private Class SettingToDeleteInfo
        Public Property SettingKey As String
        Public Property TableSuffix As String
    End Class


    ''' <summary>
    ''' Deletion runs before addition, and both share one Try. If DeleteUnusedSettings throws, the
    ''' error is logged and CheckForNewSettings does not run at all for this call.
    ''' </summary>
    Public Shared Async Function DoLocationSettingsCheck() As Task
        Try
            Await New DatabaseVersionCheck().DeleteUnusedSettings()

            'add any missing settings
            Await CheckForNewSettings()
        Catch ex As Exception
            WriteErrorLog(ex, "DoLocationSettingsCheck")
        End Try

    End Function


    ''' <summary>
    ''' The Try wraps the whole loop, so one failing lookup or insert stops the remaining settings
    ''' from being checked in this run. Settings already inserted before the failure stay in place.
    ''' </summary>
    Private Shared Async Function CheckForNewSettings() As Task

        Try
            For Each settingInfo As LocationSettingsInfo In _locationSettings.ListAllSettings

                'determine what table name we need to be looking at
                Dim dbTableName As String = LocationSettingTableNameFromSettingType(settingInfo.SettingType)
                ' Description is run through CleanSql and written back to the setting before any
                ' insert text is built. The insert places it between single quotes without
                ' doubling them again.
                settingInfo.Description = CleanSql(settingInfo.Description)

                ' Only missing keys are inserted, so existing rows keep their stored values. A
                ' lookup error counts as present (see LocationSettingExists), which skips the
                ' insert for that key.
                If Not Await LocationSettingExists(settingInfo.Name, dbTableName) Then

                    'create the appropriate insert statement if the value is not already present, based on the table
                    Dim sql As String
                    ' String values are the only ones whose single quotes are doubled, so a
                    ' default of It's becomes 'It''s' in the SQL. Keys and the other quoted values
                    ' are placed in the text as they are.
                    If dbTableName = "LocationSettingsStrings" Then
                        sql = "Insert Into " & dbTableName & " (SettingKey, LocationSettingsTypeId, SettingValue, Description, HelpID, RowGuid) Values ('" &
                              settingInfo.Name.ToString & "', " & settingInfo.CategoryID.ToString & ", '" & settingInfo.StringValue.ToString.Replace("'", "''") & "', '" & settingInfo.Description.ToString & "', " & settingInfo.HelpID.ToString & ", NewId())"
                    ElseIf dbTableName = "LocationSettingsDate" Then
                        ' The stored text is whatever DateValue.ToString produces, inside quotes,
                        ' and the database has to parse it. The time branch below works the same
                        ' way with TimeValue.
                        sql = "Insert Into " & dbTableName & " (SettingKey, LocationSettingsTypeId, SettingValue, Description, HelpID, RowGuid) Values ('" &
                              settingInfo.Name.ToString & "', " & settingInfo.CategoryID.ToString & ", '" & settingInfo.DateValue.ToString & "', '" & settingInfo.Description.ToString & "', " & settingInfo.HelpID.ToString & ", NewId())"
                    ElseIf dbTableName = "LocationSettingsTime" Then
                        sql = "Insert Into " & dbTableName & " (SettingKey, LocationSettingsTypeId, SettingValue, Description, HelpID, RowGuid) Values ('" &
                              settingInfo.Name.ToString & "', " & settingInfo.CategoryID.ToString & ", '" & settingInfo.TimeValue.ToString & "', '" & settingInfo.Description.ToString & "', " & settingInfo.HelpID.ToString & ", NewId())"
                    ElseIf dbTableName = "LocationSettingsBoolean" Then
                        ' Booleans go in unquoted. CInt(True) is -1 in Visual Basic, so Math.Abs
                        ' gives 1, while False gives 0.
                        sql = "Insert Into " & dbTableName & " (SettingKey, LocationSettingsTypeId, SettingValue, Description, HelpID, RowGuid) Values ('" &
                              settingInfo.Name.ToString & "', " & settingInfo.CategoryID.ToString & ", " & Math.Abs(CType(settingInfo.BooleanValue, Integer)).ToString & ", '" & settingInfo.Description.ToString & "', " & settingInfo.HelpID.ToString & ", NewId())"
                    ElseIf dbTableName = "LocationSettingsNumeric" Then
                        ' Str always writes a period as the decimal separator, whatever the
                        ' culture, and puts a leading space before non-negative numbers. So 2.5
                        ' becomes " 2.5", which SQL reads as a numeric literal.
                        sql = "Insert Into " & dbTableName & " (SettingKey, LocationSettingsTypeId, SettingValue, Description, HelpID, RowGuid) Values ('" &
                              settingInfo.Name.ToString & "', " & settingInfo.CategoryID.ToString & ", " & Microsoft.VisualBasic.Conversion.Str(settingInfo.NumericValue) & ", '" & settingInfo.Description.ToString & "', " & settingInfo.HelpID.ToString & ", NewId())"
                    Else
                        sql = "Insert Into " & dbTableName & " (SettingKey, LocationSettingsTypeId, SettingValue, Description, HelpID, RowGuid) Values ('" &
                              settingInfo.Name.ToString & "', " & settingInfo.CategoryID.ToString & ", " & settingInfo.StringValue.ToString & ", '" & settingInfo.Description.ToString & "', " & settingInfo.HelpID.ToString & ", NewId())"
                    End If


                    ' Each missing setting gets its own statement through mAdo. On the server,
                    ' NewId() fills RowGuid with a fresh GUID for every row.
                    Await mAdo.SqlExecuteAsync(sql)
                End If
            Next


        Catch ex As Exception
            WriteErrorLog(ex, "CheckForNewSettings")
        End Try

    End Function

    ''' <summary>
    ''' The key is bound as a parameter, but a table name cannot be, so it is joined into the text.
    ''' The caller here passes a name from LocationSettingTableNameFromSettingType.
    ''' </summary>
    Private Shared Async Function LocationSettingExists(settingKey As String, tableName As String) As Task(Of Boolean)

        Try

            Dim sql As String = "Select SettingId From " & tableName & " Where SettingKey = @SettingKey"
            Using conn As New SqlClient.SqlConnection(ConnString(False))
                conn.Open()
                Using command As New SqlClient.SqlCommand(sql, conn)
                    command.Parameters.AddWithValue("@SettingKey", settingKey)

                    Using reader As SqlClient.SqlDataReader = Await command.ExecuteReaderAsync

                        ' HasRows answers the question without reading any row. The value is
                        ' captured before the explicit closes below, and the Using blocks dispose
                        ' the same objects again on exit.
                        Dim rowsExist = reader.HasRows
                        command.Dispose()
                        reader.Close()
                        conn.Close()
                        conn.Dispose()
                        Return rowsExist
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex, "LocationSettingExists")
            ' A failed lookup reports True, which makes CheckForNewSettings skip the insert for
            ' this key. A lookup error therefore never leads to an insert.
            Return True
        End Try

    End Function
End Class
End Namespace
