' Adapts untyped command parameters for the settle screen's transaction and number-pad actions.
' Each Async Sub converts its Object argument to Integer and awaits the same-named overload that
' takes an Integer. Because they are Async Sub, control returns to the command at the first Await,
' so callers can neither await completion nor catch their exceptions.
Imports System.Diagnostics.CodeAnalysis

Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.Receipts
Imports CloudClient
Imports MobileEntities
Imports MobileEntities.DataContracts
Imports Newtonsoft.Json
Imports PosExtensionsStandard
Imports Xamarin.CommunityToolkit.ObjectModel
Imports Xamarin.Essentials
Imports Xamarin.Forms


Namespace ViewModels.Settle

Partial Public Class SettleScreenViewModel
    Inherits BaseViewModel



#Region "Transaction Actions"

    ''' <summary>
    ''' Display Confirm Void
    ''' </summary>
    Private Async Sub TransactionVoidClicked(parameter As Object)

        ' CType on an Object uses VB conversion: Nothing becomes 0, a numeric string such as "3"
        ' becomes 3, and a non-numeric value throws InvalidCastException.
        Await TransactionVoidClicked(CType(parameter, Integer))

    End Sub

    Private Async Sub TransactionVoidConfirmClicked(parameter As Object)

        Await TransactionVoidConfirmClicked(CType(parameter, Integer))

    End Sub

    Private Async Sub TransactionCompleteClicked(parameter As Object)
        Await TransactionCompleteClicked(CType(parameter, Integer))



    End Sub

#End Region

#Region "Number Pad Actions"

    Private Async Sub ChequeNumberPadClicked(parameter As Object)

        ' The number-pad handlers use the same conversion and pass the Integer on unchanged.
        Await ChequeNumberPadClicked(CType(parameter, Integer))

    End Sub

    Private Async Sub ManualCreditNumberPadClicked(parameter As Object)

        Await ManualCreditNumberPadClicked(CType(parameter, Integer))

    End Sub

    Private Async Sub CustomPaymentNumberPadClicked(parameter As Object)

        Await CustomPaymentNumberPadClicked(CType(parameter, Integer))

    End Sub

#End Region

End Class

End Namespace
