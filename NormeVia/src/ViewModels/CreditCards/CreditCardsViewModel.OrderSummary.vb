Imports System.Windows.Input
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers

Namespace ViewModels.CreditCards
Partial Public Class CreditCardsViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' The card page's order summary (CreditCardsOrderSummaryView) takes the page's own view model
    ''' as its context.
    ''' </summary>
    Public ReadOnly Property ViewModel As CreditCardsViewModel
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' The tip choices of the summary: the store's gratuity prompts (DatacapGratuityPrompt1-4, in
    ''' percent) that are above zero, each shown as its percentage, e.g. "18%".
    ''' </summary>
    Public ReadOnly Property TipGratuityList As List(Of Object)
        Get
            Return {DatacapGratuityPrompt1, DatacapGratuityPrompt2, DatacapGratuityPrompt3, DatacapGratuityPrompt4}.
                Where(Function(x) x > 0).Select(Function(x) CObj(New With {.Text = x & "%", .Percent = x})).ToList
        End Get
    End Property

    ''' <summary>The tip choices show when the store has any.</summary>
    Public ReadOnly Property ShowingTipOptions As Boolean
        Get
            Return TipGratuityList.Count > 0
        End Get
    End Property

    Private _TipGratuityIndex As Integer = -1

    ''' <summary>
    ''' The tip choice taken: its percentage of the charge, to the cent, becomes the tip. For
    ''' example 18% of 40.00 gives 7.20.
    ''' </summary>
    Public Property TipGratuityIndex As Integer
        Get
            Return _TipGratuityIndex
        End Get
        Set(value As Integer)
            _TipGratuityIndex = value
            OnPropertyChanged(NameOf(TipGratuityIndex))
            If value >= 0 AndAlso value < TipGratuityList.Count Then
                TipDollarAmount = Math.Round(ChargeAmount * TipGratuityList(value).Percent * 0.01, 2, MidpointRounding.AwayFromZero)
            End If
        End Set
    End Property

    Private _TipDollarAmount As Double?

    ''' <summary>The tip in dollars that the card is charged with the sale; none when empty.</summary>
    Public Property TipDollarAmount As Double?
        Get
            Return _TipDollarAmount
        End Get
        Set(value As Double?)
            _TipDollarAmount = value
            OnPropertyChanged(NameOf(TipDollarAmount))
            OnPropertyChanged(NameOf(GratuityPercent))
        End Set
    End Property

    ''' <summary>The tip as a percentage of the charge, e.g. 7.20 on 40.00 is 18.</summary>
    Public ReadOnly Property GratuityPercent As Double
        Get
            Return If(ChargeAmount > 0, Math.Round(TipDollarAmount.GetValueOrDefault / ChargeAmount * 100, 2), 0)
        End Get
    End Property

    ''' <summary>+ and - move the tip by a quarter (the amount box's step), never below nothing.</summary>
    Public ReadOnly Property AddTipDollarAmountCommand As ICommand = New RelayCommand(Sub() TipDollarAmount = TipDollarAmount.GetValueOrDefault + 0.25)
    Public ReadOnly Property SubtractTipDollarAmountCommand As ICommand = New RelayCommand(Sub() TipDollarAmount = Math.Max(0, TipDollarAmount.GetValueOrDefault - 0.25))

    ''' <summary>
    ''' Charges the card (the swipe sale, button 0); when a tip was chosen and the sale approved,
    ''' the tip is then added to that sale as the card manager adds one.
    ''' </summary>
    Public ReadOnly Property ChargeCasheCommand As ICommand = New AsyncRelayCommand(AddressOf ChargeCardWithTip)

    ''' <summary>
    ''' Opens the card manager's functions (tip, void, refund, voice auth, batch, slip) on the
    ''' transactions page, the tip function chosen, as the main page's Credit Cards tile loads it.
    ''' </summary>
    Public ReadOnly Property OpenSettingsCommand As ICommand = New AsyncRelayCommand(
        Async Function()
            Await MainButtonClicked(500)
            WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.CreditCardsTransactionsPage})
        End Function)

    ''' <summary>A double tap on the summary turns the debug log on or off for this session.</summary>
    Public ReadOnly Property DebugModeCommand As ICommand = New RelayCommand(Sub() Dataservice.DebugLogEnabled = Not Dataservice.DebugLogEnabled)

    Private Async Function ChargeCardWithTip() As Task
        Try
            Dim tip As Double = TipDollarAmount.GetValueOrDefault
            Await MainButtonClicked(0)
            If tip > 0 AndAlso ResultsBackgroundColor = "DarkGreen" AndAlso DataCapRequest.NewCCTransactionId > 0 Then
                ChargeAmountNumberPadText = tip.ToString
                ChargeAmount = tip
                IDEntryNumberPadText = DataCapRequest.NewCCTransactionId.ToString
                Await ProcessAddGratuityDCDirect()
            End If
            TipDollarAmount = Nothing
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
