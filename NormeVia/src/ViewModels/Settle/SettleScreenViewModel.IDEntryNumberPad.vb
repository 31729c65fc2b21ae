' Handles presses on the settle screen's ID entry keypad. Digit buttons append to IDEnteredText,
' 99 deletes the last character, 502 is ignored and 100 submits. On submit, an empty entry shows
' the error flag. Otherwise the selected transaction type decides whether a gift card is verified
' through the cloud service or locally, or a loyalty card is verified, and some successful checks
' switch from ID entry to amount entry. Every exception is logged rather than rethrown.
Imports LormeTia
Imports SettingsHelpers

Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    Private Async Function IDEntryNumberPadClicked(buttonId As Integer) As Task

        Try
            IDEnteredErrorVisible = False

            Select Case buttonId
                Case 99
                    If IDEnteredText.Length > 0 Then
                        IDEnteredText = Microsoft.VisualBasic.Strings.Left(IDEnteredText, IDEnteredText.Length - 1)
                    End If

                Case 502 'pass, do nothing

                Case 100
                    If IDEnteredText.Length = 0 Then
                        IDEnteredErrorVisible = True
                    Else
                        Select Case SelectedTransactionType.TransactionTypeId
                            Case Enums.PaymentMethods.GiftCard
                                If PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.ePostApproval Then
                                    PleaseWaitVisible = True

                                    Await VerifyGiftCardCloudService(False, False)
                                Else
                                    If Await VerifyGiftCardLocal() Then
                                        AmountTenderedVisible = True
                                        EnterIDVisible = False
                                    End If
                                End If

                            Case Enums.PaymentMethods.LoyaltyCard
                                If RewardsEnabled Then
                                    Await VerifyLoyaltyCard()
                                Else
                                    ' Without rewards, a successful loyalty check moves straight
                                    ' to amount entry; with rewards enabled, the result leaves the
                                    ' visible panels unchanged here.
                                    If Await VerifyLoyaltyCard() Then
                                        AmountTenderedVisible = True
                                        EnterIDVisible = False
                                    End If
                                End If
                            Case Else
                            'pass
                        End Select
                    End If

                Case Else
                    ' Any other button id is appended as its text, so pressing 7 after "12" gives
                    ' "127".
                    IDEnteredText &= buttonId.ToString

            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

End Class
End Namespace
