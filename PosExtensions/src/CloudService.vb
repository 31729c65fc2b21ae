' Loads cloud service settings into one object by awaiting the shared utility getters one key at a
' time, decrypting the stored password along the way. Any exception is logged and the caller gets
' Nothing, never a partly filled object.
Imports LormeTia

Public Class CloudService

    Public Shared Async Function GetCloudServiceSettings() As Task(Of CloudServiceSettingsInfo)
        Try
            Dim c As New CloudServiceSettingsInfo

            With c
                .MerchantId = Await Utilities.MiscUtilities.GetString("MerchantId", "")
                .UserName = Await Utilities.MiscUtilities.GetString("CloudServiceUserName", "")
                .Password = StringEncryptionHelpers.Decrypt(Await Utilities.MiscUtilities.GetString("CloudServicePassword", ""), "ENCRYPTION_KEY_PLACEHOLDER")
                .StoreId = Await Utilities.MiscUtilities.GetString("StoreId", "")
                ' Enabled only when the stored number equals exactly 1; a missing setting falls
                ' back to 0, which leaves the service disabled.
                .GiftCardsEnabled = Await Utilities.MiscUtilities.GetNumeric("GiftCardService", 0) = 1
                .LoyaltyCardsEnabled = Await Utilities.MiscUtilities.GetNumeric("LoyaltyCardService", 0) = 1
                .url = Await Utilities.MiscUtilities.GetString("CloudServiceURL", "")

            End With

            Return c


        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try


    End Function


End Class
