' Forwards incoming view-model messages to this class's async operations, converting each Object
' payload to an Integer before awaiting the matching method.
Option Explicit On
Option Strict On

Imports LormeTia
Imports NormeVia.ViewModels.Base

Namespace ViewModels.CreditCards
Partial Public Class CreditCardsViewModel
    Inherits BaseViewModel

#Region " Fields "

    Public Enum eManagerFunction
        AddGratuity
        Void
        Refund
        VoidRefund
        VoiceAuth
        Batch
        Reversal
        SignatureSlip
        DownloadParameters
    End Enum

    Private Enum eRefundMethod
        CTroutD
        CardSwipe
        CardKeyed
    End Enum

#End Region

    ''' <summary>
    ''' Being Async Sub, exceptions from InitialSetup are not returned to the sender.
    ''' </summary>
    Private Async Sub HandleInitialSetupMessage(sender As Object, message As ViewModelInitialSetupMessage)

        Await InitialSetup
    End Sub

    ''' <summary>
    ''' CInt converts the boxed payload, so Nothing becomes 0 and a string "3" becomes 3, while an
    ''' unconvertible value throws InvalidCastException before MainButtonClicked runs.
    ''' </summary>
    Private Async Sub HandleCreditCardMainButtonClickedMessage(button As Object)

        Await MainButtonClicked(CInt(button))
    End Sub

    Private Async Sub HandleCreditCardIdEntryNumberPadButtonClickedMessage(button As Object)

        Await IdEntryNumberPadButtonClicked(CInt(button))
    End Sub

    Private Async Sub HandleCreditCardTransactionSelectedMessage(creditCardTransactionId As Object)

        Await TransactionSelected(CInt(creditCardTransactionId))
    End Sub

End Class
End Namespace
