' Receives UI and messenger events for the order entry screen and forwards each one to an awaited
' async method of the same view model. Handlers that take Object convert it with CInt before
' forwarding. Handlers that take String pass it on unchanged. Each handler is an Async Sub, so
' whoever raises the event does not wait for the forwarded work to finish.
Imports LormeTia
Imports LormeTia.Extensions
Imports LormeTia.CustomExceptions
Imports LormeTia.StandardMessages
Imports LormeTia.Constants
Imports LormeTia.Constants.SoftKeyEnum
Imports LormeTia.SettingsEnum
Imports LormeTia.ServiceConstants
Imports LormeTia.AdminEnum
Imports LormeTia.CommonEnum
Imports NormeVia.ViewModels.Messages
Imports NormeVia.ViewModels.Base
Imports PosExtensionsStandard.Extensions
Imports Syncfusion.XForms.PopupLayout
Imports Xamarin.Forms
Imports LormeTia.Enums
Imports PaymentMessages = LormeTia.StandardMessages.PaymentMessages
Imports CommunityToolkit.Mvvm.Input
Imports LoggingMessages = LormeTia.StandardMessages.LoggingMessages
Imports SqlLiteMessages = LormeTia.StandardMessages.SqlLiteMessages
Imports Syncfusion.XForms.Buttons
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports NormeVia.ViewModels.PrintOrder.OrderPrintViewModels
Imports NormeVia.ViewModels.OrderEntry.NumPad
Imports SettingsHelpers
Imports Xamarin.Essentials
Imports Application = Xamarin.Forms.Application
Imports Extensions = PosExtensionsStandard.Extensions.Extensions
Imports Resx = NormeVia.Resx


Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

#Region "Public Methods"


    ''' <summary>
    ''' The (recipient, message) shape fits a messenger callback; the message itself is ignored and
    ''' only InitialSetup runs.
    ''' </summary>
    Private Async Sub TakeControl(recipient As Object, message As ViewModelInitialSetupMessage)

        Await InitialSetup()
    End Sub

    ''' <summary>
    ''' Unlike the other messenger handlers, this one forwards the whole message, so the lookup
    ''' reads its data from it.
    ''' </summary>
    Private Async Sub LookupRewardsCard(recipient As Object, message As RewardsCardLookupMessage)

        Await RewardsCardLookup(message)
    End Sub


    Private Async Sub UpdateOrderHeader(recipient As Object)

        Await UpdateOrderHeaderText()

    End Sub

    ''' <summary>
    ''' With ShowSubmitConfirmation on, the split is deferred: the confirmation view model is
    ''' restarted with SplitByGuest as its caller and then shown; otherwise the split runs at once.
    ''' </summary>
    Private Async Sub SeatSplitRequest()

        If Dataservice.ShowSubmitConfirmation Then

            Ioc.Default.GetRequiredService(Of SubmitConfirmationViewModel).StartOver(SubmitConfirmationCaller.SplitByGuest)
            Ioc.Default.GetRequiredService(Of MainWindowViewModel).SubmitConfirmationVisible = True

        Else
            Await SplitByGuest()

        End If

    End Sub


    Private Async Sub ModifierTextHasBeenTextChanged()

        Await ShowModifiers()

    End Sub


    Private Async Sub OnScaleButtonClicked(value As String)

        Await ScaleButtonClicked(value)

    End Sub

    ''' <summary>
    ''' CInt accepts a boxed number or a numeric string, for example "3" becomes 3, and Nothing
    ''' becomes 0; a non-numeric value throws.
    ''' </summary>
    Private Async Sub ReasonButtonClicked(value As Object)

        Await RefundReasonClicked(CInt(value))

    End Sub

    Private Async Sub SearchResultSelected(value As Object)

        ' CInt yields an Integer, so this call resolves to the Integer overload rather than
        ' calling this handler again.
        Await SearchResultSelected(CInt(value))

    End Sub


    Private Async Sub ItemChangeOrderTypeRequest(value As Object)

        Await ChangeOrderType(CInt(value))

    End Sub

    Private Async Sub LoyaltyCardNumberClicked(value As Object)


        Await LoyaltyCardNumberPadButtonClicked(CInt(value))

    End Sub


    Private Async Sub CombineOrderButtonClicked(value As Object)

        ' As with SearchResultSelected, the Integer argument selects the other overload, so there
        ' is no recursion.
        Await CombineOrderButtonClicked(CInt(value))

    End Sub

    Private Async Sub BarModifierButtonClicked(value As Object)

        Await AddBarModifier(CInt(value))

    End Sub

#Region "Number Pad Events"

    ''' <summary>
    ''' Handles discount percent / amount needed
    ''' </summary>
    ''' <param name="value"></param>
    Private Async Sub OnDiscountNumberPadButtonClicked(value As String)

        ' The pad value stays a string here; parsing it into a percent or amount is left to
        ' DiscountNumberPadButtonClicked.
        Await DiscountNumberPadButtonClicked(value)

    End Sub

    ''' <summary>
    ''' Handles price change for items
    ''' </summary>
    ''' <param name="value"></param>
    Private Async Sub OnPriceChangeNumberPadButtonClicked(value As String)

        Await PriceChangeNumberPadButtonClicked(value)
  
    End Sub


#End Region

#End Region


End Class
End Namespace
