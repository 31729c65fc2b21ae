Imports NormeVia.ViewModels.Base
Imports SettingsHelpers.ErrorLog
Imports Microsoft.VisualBasic

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel : Inherits BaseViewModel

    ''' <summary>
    ''' Readies the tablet's manual card page as the settle screen readies its own: the four card
    ''' type buttons take their names from the CreditCardButton1-4 settings, and no type, auth
    ''' code, gratuity or total is left from the card before.
    ''' </summary>
    Private Async Function LoadManualCreditPresets() As Task
        Try
            ManualCreditPreset1Text = Trim(Await GetStringSetting("CreditCardButton1"))
            ManualCreditPreset2Text = Trim(Await GetStringSetting("CreditCardButton2"))
            ManualCreditPreset3Text = Trim(Await GetStringSetting("CreditCardButton3"))
            ManualCreditPreset4Text = Trim(Await GetStringSetting("CreditCardButton4"))
            ManualCreditCardType = 0
            ManualCreditAuthCode = 0
            ManualCreditGratuity = 0
            ManualCreditTotal = 0
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
