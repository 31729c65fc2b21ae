' Handles the confirm step of the gift card screen. Once CheckFields passes, the card is looked up
' by its track text, checked against the current screen mode, and passed to the activate, reload,
' status, return, cash-out or deactivate handler. The methods share view model state: _ScreenMode
' picks the branch, CardNumberText and _giftCardsNeverExpire drive the lookup, and
' ActiveGiftCardInfo holds the result that the checks read. The Pending and Disable checks apply
' only when the gift card method is CurrentSystem. The pressed button's text decides the Boolean
' each handler receives.
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.My.Resources
Imports NormeVia.ViewModels.Base
Imports Microsoft.AppCenter.Analytics
Imports SettingsHelpers

Namespace ViewModels.GiftCards
    Partial Public Class GiftCardsViewModel
        Inherits BaseViewModel

#Region "Gift Card Processing"

        ''' <summary>
        ''' Same flow as ContinueTransaction. It looks the card up only for Activate, AddValue and
        ''' GetStatus, and sets ErrorText and ErrorVisible directly rather than through ShowError.
        ''' </summary>
        Private Async Function ContinueTransaction_ToDelete(buttonId As String) As Task
            Try
                ' Swiping is turned off first, before any early exit, and nothing in this method
                ' turns it back on.
                GiftCardCanSwipe = False
                If CheckFields() = False Then Exit Function
                If _ScreenMode = eGiftCardScreenMode.Activate Then
                    ActiveGiftCardInfo = Await HttpClient.GetGiftCardInfoByCardTrack(CardNumberText, _giftCardsNeverExpire)
                    ' A card of any type other than Pending counts as already activated, so
                    ' activation is refused and add value is suggested instead.
                    If ActiveGiftCardInfo.GiftCardTypeID <> eGiftCardTypeId.Pending AndAlso PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.CurrentSystem Then
                        ErrorText = "THIS GIFT CARD WAS PREVIOUSLY ACTIVATED. USE ADD VALUE TO REPLENISH THE CARD"
                        ErrorVisible = True
                        Exit Function
                    End If
                    ' ToUpper makes the match case-insensitive, so "Continue" passes True while
                    ' "Yes" or any other text passes False.
                    Await ActivateGiftCard(buttonId.ToUpper = "CONTINUE")

                ElseIf _ScreenMode = eGiftCardScreenMode.AddValue Then
                    ActiveGiftCardInfo = Await HttpClient.GetGiftCardInfoByCardTrack(CardNumberText, _giftCardsNeverExpire)
                    If ActiveGiftCardInfo.GiftCardTypeID = eGiftCardTypeId.Pending AndAlso PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.CurrentSystem Then
                        ErrorText = TT_CARDNOTFOUND
                        ErrorVisible = True
                        Exit Function
                    End If

                    ' This check runs after the Pending check, so a card that is both Pending and
                    ' disabled reports not found.
                    If ActiveGiftCardInfo.Disable AndAlso PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.CurrentSystem Then
                        ErrorText = TT_DISABLED
                        ErrorVisible = True
                        Exit Function
                    End If
                    Await ReloadGiftCard(buttonId.ToUpper = "CONTINUE")

                ElseIf _ScreenMode = eGiftCardScreenMode.GetStatus Then
                    ActiveGiftCardInfo = Await HttpClient.GetGiftCardInfoByCardTrack(CardNumberText, _giftCardsNeverExpire)
                    If ActiveGiftCardInfo.GiftCardTypeID = eGiftCardTypeId.Pending AndAlso PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.CurrentSystem Then
                        ErrorText = TT_CARDNOTFOUND
                        ErrorVisible = True
                        Exit Function
                    End If
                    Await StatusGiftCard(buttonId.ToUpper = "CONTINUE")

                ElseIf _ScreenMode = eGiftCardScreenMode.ReturnGiftCard Then
                    Await ReturnGiftCard(buttonId.ToUpper = "CONTINUE")

                ElseIf _ScreenMode = eGiftCardScreenMode.CashOut Then
                    Await CashOutGiftCard(buttonId.ToUpper = "CONTINUE")

                ElseIf _ScreenMode = eGiftCardScreenMode.DeactivateGiftCard Then
                    Await DeactivateGiftCard(buttonId.ToUpper = "CONTINUE")
                End If

            Catch ex As Exception
            End Try
        End Function


        ''' <summary>
        ''' Buyer is in gift card screen and hits continue
        ''' </summary>
        ''' <param name="buttonId">"Continue" or "Yes" </param>
        Private Async Function ContinueTransaction(buttonId As String) As Task
            Try
                GiftCardCanSwipe = False
                If CheckFields() = False Then Exit Function
                ' The lookup runs for every screen mode, so ActiveGiftCardInfo is refreshed even
                ' for return, cash-out and deactivate.
                ActiveGiftCardInfo = Await HttpClient.GetGiftCardInfoByCardTrack(CardNumberText, _giftCardsNeverExpire)

                ' When the method is not CurrentSystem, every guard below is False and each mode
                ' goes straight to its handler.
                Dim CurrentSystem As Boolean = PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.CurrentSystem
                Dim IsContinue As Boolean = buttonId.ToUpper = "CONTINUE"
                ' A mode that matches no case does nothing and shows no error.
                Select Case _ScreenMode
                    Case eGiftCardScreenMode.Activate
                        ' Only a Pending card may be activated, so a card that already has any
                        ' other type stops here.
                        If ActiveGiftCardInfo.GiftCardTypeID <> eGiftCardTypeId.Pending AndAlso CurrentSystem Then
                            ShowError(TT_CARDALREADYACTIVATEDUSEADDVALUE)
                            Exit Function
                        End If
                        Await ActivateGiftCard(IsContinue)

                    Case eGiftCardScreenMode.AddValue
                        ' For a reload, a Pending card is reported as not found, and a disabled
                        ' card is refused next.
                        If ActiveGiftCardInfo.GiftCardTypeID = eGiftCardTypeId.Pending AndAlso CurrentSystem Then
                            ShowError(TT_CARDNOTFOUND)
                            Exit Function
                        End If

                        If ActiveGiftCardInfo.Disable AndAlso CurrentSystem Then
                            ShowError(TT_DISABLED)
                            Exit Function
                        End If

                        Await ReloadGiftCard(IsContinue)

                    Case eGiftCardScreenMode.GetStatus
                        ' A status request on a Pending card is reported as not found instead of
                        ' showing its details.
                        If ActiveGiftCardInfo.GiftCardTypeID = eGiftCardTypeId.Pending AndAlso CurrentSystem Then
                            ShowError(TT_CARDNOTFOUND)
                            Exit Function
                        End If

                        Await StatusGiftCard(IsContinue)

                    ' Return, cash-out and deactivate have no card checks in this method.
                    Case eGiftCardScreenMode.ReturnGiftCard
                        Await ReturnGiftCard(IsContinue)

                    Case eGiftCardScreenMode.CashOut
                        Await CashOutGiftCard(IsContinue)

                    Case eGiftCardScreenMode.DeactivateGiftCard
                        Await DeactivateGiftCard(IsContinue)

                End Select

            Catch ex As Exception
                ' A failure in the lookup or a handler is logged and not rethrown, so the awaiting
                ' caller completes normally.
                ex.WriteErrorLog()
            End Try
        End Function

#End Region

    End Class
End Namespace
