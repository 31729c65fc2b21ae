' Loads the call-center connection and behaviour settings into a CallCenterSettingsInfo and writes
' them back. GetCallCenterSettings reads each value from the settings store through MiscUtilities,
' or mostly from the registry's Development values while a debugger is attached.
' SaveCallCenterSettings writes the same keys through DatabaseRoutines. The password is the one
' value transformed: decrypted after loading and encrypted before saving, with the same key. Both
' methods log exceptions and do not rethrow them.
Imports SettingsHelpers

Public Class CallCenterSettings

    Public Shared Async Function GetCallCenterSettings() As Task(Of CallCenterSettingsInfo)

        Try

            Dim CallCenterSettings As New CallCenterSettingsInfo

            With CallCenterSettings

                ' With a debugger attached, the connection details come from the registry and the
                ' password is used as read, with no decryption; only Enabled still comes from the
                ' settings store.
                If Debugger.IsAttached Then

                    .Enabled = Await Utilities.MiscUtilities.GetBool("CallCenterEnabled", False)

                    .MerchantId = RegistryHelpers.RegRead("Development", "MerchantId")
                    .UserName = RegistryHelpers.RegRead("Development", "Username")
                    .Password = RegistryHelpers.RegRead("Development", "Password")
                    .StoreId = RegistryHelpers.RegRead("Development", "StoreId")
                    .Url = RegistryHelpers.RegRead("Development", "CallCenterUrl")
                    ' These debug-only values are fixed here and ignore the stored CallCenter
                    ' settings.
                    .AutoPrintReceipt = True
                    .DefaultUserId = 2
                    .UpdateInterval = 30

                Else

                    .Enabled = Await Utilities.MiscUtilities.GetBool("CallCenterEnabled", False)
                    .MerchantId = Await Utilities.MiscUtilities.GetString("MerchantId", "")
                    .UserName = Await Utilities.MiscUtilities.GetString("CloudServiceUserName", "")
                    .Password = Await Utilities.MiscUtilities.GetString("CloudServicePassword", "")
                    ' The stored value is ciphertext, and it must be decrypted with the same key
                    ' SaveCallCenterSettings encrypts with.
                    .Password = StringEncryptionHelpers.Decrypt(.Password, "<encryption-key>")
                    .StoreId = Await Utilities.MiscUtilities.GetString("StoreId", "")
                    .Url = Await Utilities.MiscUtilities.GetString("CallCenterServiceURL", "")
                    .AutoPrintReceipt = Await Utilities.MiscUtilities.GetBool("CallCenterAutoPrintReceipt", False)
                    ' A missing setting yields 0 for both numeric values.
                    .DefaultUserId = Await Utilities.MiscUtilities.GetNumeric("CallCenterDefaultUserId", 0)
                    .UpdateInterval = Await Utilities.MiscUtilities.GetNumeric("CallCenterClientUpdateInterval", 0)

                End If

            End With

            Return CallCenterSettings

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

            ' Callers get Nothing on any failure, so they must check for it before use.
            Return Nothing

        End Try

    End Function

    Public Shared Async Function SaveCallCenterSettings(callCenterSettings As CallCenterSettingsInfo) As Task

        Try

            With callCenterSettings

                ' The saves run one after another. If one throws, the keys already written stay
                ' written, the rest are skipped, and the caller sees no error.
                Await DatabaseRoutines.SaveBool("CallCenterEnabled", .Enabled)

                Await DatabaseRoutines.SaveString("CloudServiceUserName", .UserName)
                Await DatabaseRoutines.SaveString("CloudServicePassword", StringEncryptionHelpers.Encrypt(.Password, "<encryption-key>"))
                Await DatabaseRoutines.SaveString("StoreId", .StoreId)
                Await DatabaseRoutines.SaveString("MerchantId", .MerchantId)
                Await DatabaseRoutines.SaveString("CallCenterServiceURL", .Url)
                Await DatabaseRoutines.SaveBool("CallCenterAutoPrintReceipt", .AutoPrintReceipt)
                Await DatabaseRoutines.SaveNumeric("CallCenterDefaultUserId", .DefaultUserId)
                Await DatabaseRoutines.SaveNumeric("CallCenterClientUpdateInterval", .UpdateInterval)

            End With


        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

End Class
