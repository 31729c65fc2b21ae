' Upgrades the database for room charging in one fixed sequence. It adds a disabled ticket button
' and an AllowRoomCharge permission that is switched on for every row. It creates a RoomCharges
' table for postings and adds Hotel Interface location settings with their default values. Each
' settings row is tied to the id of the 'Hotel Interface' settings type, so that type is inserted
' first and its id is read back before any setting is written. Any exception stops the remaining
' steps and is only logged, so callers awaiting this method never see a failure.
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
#Region "Version 7"
    ''' <summary>
    ''' Runs as one version step. It has no guard against running twice, so each insert and the
    ''' CREATE TABLE depend on being executed once against a database at the prior version.
    ''' </summary>
    Private Async Function AddRoomChargeFields() As Task


        Try


            ' The button goes in at position 8 with Disable set to 1, so it exists but starts out
            ' disabled.
            Await mAdo.SqlExecuteAsync("Insert Into uiTicketButtons (ButtonPosition, Description, ButtonCaption, Disable, ButtonImageId) Values (8, 'Room Charge', 'Room Charge', 1, 112)")

            ' The column is created through the boolean helper, then given a default of 1 through
            ' the integer helper, so permission rows inserted later allow room charge.
            Await AddBooleanField("Permissions", "AllowRoomCharge")
            Await AddIntegerFieldDefaultValue("Permissions", "AllowRoomCharge", 1)

            ' A default only fills rows inserted after it exists, so rows already present are set
            ' to 1 explicitly.
            Await mAdo.SqlExecuteAsync("Update Permissions Set AllowRoomCharge = 1")

            ' One row per charge attempt. PMSSent and PMSResponse are unbounded text, and Archived
            ' and Void are nullable bits with no default.
            Await mAdo.SqlExecuteAsync("CREATE TABLE RoomCharges(RoomChargeId INT IDENTITY PRIMARY KEY, " &
                                       "TicketId INT, RoomNum Varchar(10), Folio Varchar(50), FolioNumber INT, " &
                                       "TxAmount FLOAT, GratuityAmount FLOAT, TimeDateStamp DATETIME, " &
                                       "PMSSent nVarChar(Max), PMSResponse nVarChar(Max)," &
                                       "TerminalId INT, UserId INT, Archived BIT, Void BIT)")

            'Location Settings
            Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsTypes (SettingTypeDesc, ParentCategoryId) " & "Values ('Hotel Interface', 16)")
            ' Must follow the insert above. The returned id is concatenated into every setting
            ' insert below, so a wrong lookup would file all of them under another type.
            Dim hotelInterfaceSettingTypeId As Integer = Await HotelInterfaceSettingIndex()

            ' The two disclaimer strings together form the sentence printed under the signature
            ' line, and a blank value omits that line.
            Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsStrings (SettingKey, SettingValue, LocationSettingsTypeId, Description) Values (" &
                                       "'RoomChargeSignatureSlipDisclaimer1', 'I agree to add the above total', " & hotelInterfaceSettingTypeId &
                                       ", 'Text to print immediately below signature line on the room charge signature slip - leave blank to omit')")
            Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsStrings (SettingKey, SettingValue, LocationSettingsTypeId, Description) Values (" &
                                       "'RoomChargeSignatureSlipDisclaimer2', 'to my final hotel bill', " & hotelInterfaceSettingTypeId &
                                       ", 'Text to print on 2nd line below signature line on the room charge signature slip - leave blank to omit')")

            ' Both auto-print flags start at 0, so no slip prints automatically until they are
            ' turned on.
            Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsBoolean (SettingKey, SettingValue, LocationSettingsTypeId, Description) Values (" &
                                       "'RoomChargeAutoPrintPendingSignatureSlip', 0, " & hotelInterfaceSettingTypeId &
                                       ", 'Set to Yes to print a signature slip immediately after the folios are retrieved')")

            Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsBoolean (SettingKey, SettingValue, LocationSettingsTypeId, Description) Values (" &
                                       "'RoomChargeAutoPrintPostSignatureSlip', 0, " & hotelInterfaceSettingTypeId &
                                       ", 'Set to Yes to print a signature slip immediately after a successful post')")

            ' The card defaults below read the room number from track 1, delimited by '%' and '?',
            ' taking 4 characters from position 1.
            Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsNumeric (SettingKey, SettingValue, LocationSettingsTypeId, Description) Values (" &
                                       "'RoomChargeCardTrack', 1, " & hotelInterfaceSettingTypeId &
                                       ", 'Enter the track number that contains the room number')")

            Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsStrings (SettingKey, SettingValue, LocationSettingsTypeId, Description) Values (" &
                                       "'RoomChargeCardStartSentinel', '%', " & hotelInterfaceSettingTypeId &
                                       ", 'Enter the character that indicates the start of the track')")
            Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsStrings (SettingKey, SettingValue, LocationSettingsTypeId, Description) Values (" &
                                       "'RoomChargeCardEndSentinel', '?', " & hotelInterfaceSettingTypeId &
                                       ", 'Enter the character that indicates the end of the track')")

            Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsNumeric (SettingKey, SettingValue, LocationSettingsTypeId, Description) Values (" &
                                       "'RoomChargeCardStartPosition', 1, " & hotelInterfaceSettingTypeId &
                                       ", 'Enter the start position of the room number')")

            Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsNumeric (SettingKey, SettingValue, LocationSettingsTypeId, Description) Values (" &
                                       "'RoomChargeCardLength', 4, " & hotelInterfaceSettingTypeId &
                                       ", 'Enter the length of the room number (maximum of 4 characters are sent to posting interface')")

        Catch ex As Exception
            ' The error is logged and swallowed, leaving whichever steps already ran in place
            ' while skipping the rest.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

#End Region


End Class
End Namespace
