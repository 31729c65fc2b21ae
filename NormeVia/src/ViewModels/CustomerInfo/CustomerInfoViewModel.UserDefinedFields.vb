' Reads the enable flags and labels of three user-defined customer fields from settings, plus the
' visibility of the customer and signature images.
Imports SettingsHelpers

Namespace ViewModels.CustomerInfo
Partial Public Class CustomerInfoViewModel

    Private Async Function LoadUserDefinedFields() As Task
        Try
            ' Settings are awaited one by one. If one fails, the properties already set keep their
            ' new values, the rest keep their old ones, and the error is only logged.
            UserDefinedField1Enabled = Await GetBooleanSetting("CustomerInfoUserDefinedField1")
            UserDefinedField1Label = Await GetStringSetting("CustomerInfoUserDefinedField1Label")
            UserDefinedField2Enabled = Await GetBooleanSetting("CustomerInfoUserDefinedField2")
            UserDefinedField2Label = Await GetStringSetting("CustomerInfoUserDefinedField2Label")
            UserDefinedField3Enabled = Await GetBooleanSetting("CustomerInfoUserDefinedField3")
            UserDefinedField3Label = Await GetStringSetting("CustomerInfoUserDefinedField3Label")
            CustomerImageVisible = Await GetBooleanSetting("CustomerInfoCustomerImage")
            SignatureImageVisible = Await GetBooleanSetting("CustomerInfoSignatureImage")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
