' Filters the credit card transaction list for manager functions, drives a voice-auth number pad
' that hands off to the charge-amount pad, and resets response and manager-mode screen state.
' SetTransactionsListButtonVisibility marks each row of currentTransactionsList through
' ButtonVisible, then publishes the visible rows as CurrentTransactionsListFiltered and sends a
' scroll-to-top message to the view. The other methods only set bound properties, so the view
' updates through them.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports LormeTia
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports HttpClientAPI
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic
Imports PosExtensions.CreditCardHelpers
Imports SettingsHelpers
Imports Xamarin.Forms
Imports Xamarin.Forms.Internals
Namespace ViewModels.CreditCards
    Partial Public Class CreditCardsViewModel
        Inherits BaseViewModel

        ' #Region "Private Elements"

        '#End Region

        '#Region "Private Functions"
        Private Sub SetTransactionsListButtonVisibility()
            ' Visibility is worked out in passes. Every row is first reset to visible, then each
            ' rule narrows it. The later passes look only at rows that are still visible, so a row
            ' hidden by an earlier rule stays hidden.
            Try
                With currentTransactionsList
                    For Each x In currentTransactionsList
                        x.ButtonVisible = True
                    Next

                    For Each x As CreditCardTransaction In currentTransactionsList.Where(Function(y) y.ButtonVisible)
                        ' When SelectedManagerButtonId is 503, only type 2 rows stay visible and
                        ' the filter index is ignored. Otherwise, type 2 rows survive only under
                        ' the Void function.
                        If SelectedManagerButtonId = 503 Then
                            x.ButtonVisible = x.TransactionTypeId = 2
                        Else
                            If x.TransactionTypeId = 2 Then
                                'Remove returns from any other function
                                x.ButtonVisible = ManagerFunction = eManagerFunction.Void
                            Else

                                ' Filter index 1 hides captured rows and index 2 hides rows with a
                                ' gratuity. Any other index adds no filter.
                                If x.ButtonVisible AndAlso TransactionsListFilterIndex = 1 Then
                                    'remove captured
                                    x.ButtonVisible = Not x.Captured
                                End If

                                ' A Nothing gratuity counts as 0, so such a row stays visible.
                                If x.ButtonVisible AndAlso TransactionsListFilterIndex = 2 Then
                                    'remove adjusted
                                    x.ButtonVisible = Not (x.Gratuity.GetValueOrDefault() > 0)
                                End If

                            End If
                        End If

                    Next


                    ' Unless the permission is True, rows whose ServerId differs from the current
                    ' user's id are hidden.
                    If CurrentUser.CurrentPermission.AllowCreditCardOtherUsers <> True Then
                        For Each x In currentTransactionsList.Where(Function(y) y.ButtonVisible)
                            If x.ServerId <> CurrentUser.UserId Then
                                x.ButtonVisible = False
                            End If
                        Next
                    End If

                    Try
                        For Each x In currentTransactionsList.Where(Function(y) y.ButtonVisible)
                            ' The label is the first matching user's name, two spaces, "#" and the
                            ' order id, for example "name  #42". If no user matches, the Nothing
                            ' name concatenates as empty, giving "  #42".
                            x.ServerNameText = (From u In Dataservice.Users
                                                Where u.UserId = x.ServerId
                                                Select u.FullNameFirstLast).FirstOrDefault() + "  #" & x.OrderId
                        Next
                    Catch ex As Exception
                        ' A labeling failure is logged here, so the filtered list below is still
                        ' published with whatever labels were already set.
                        ErrorLog.WriteErrorLog(ex)
                    End Try

                End With

                ' A new collection replaces the bound one rather than being edited in place. Row
                ' order follows currentTransactionsList.
                CurrentTransactionsListFiltered = New ObservableCollection(Of CreditCardTransaction)(currentTransactionsList.Where(Function(x) x.ButtonVisible).ToList())
                WeakReferenceMessenger.Default.Send(New CreditCardTransactionsListScrollToTopMessage)

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        '#End Region

        ' #Region "Command Functions"
        Private Sub VoiceAuthNumberPadClicked(buttonId As Integer)
            Try
                ' Any earlier error is hidden on every press. It is shown again only by a failed
                ' "next" below.
                VoiceAuthErrorVisible = False

                Select Case buttonId
                    ' Digits are appended while the text is shorter than 7 characters, so an
                    ' eighth digit is ignored.
                    Case 0 To 9
                        If Len(VoiceAuthNumberPadText) < 7 Then
                            VoiceAuthNumberPadText = VoiceAuthNumberPadText + buttonId.ToString()
                        End If

                    ' Closing the pad also clears the selected manager button and skips everything
                    ' else.
                    Case 88
                        'clear
                        SelectedManagerButtonId = 0
                        VoiceAuthNumberPadVisible = False
                        Exit Sub
                    Case 99
                        'backspace
                        If Len(VoiceAuthNumberPadText) > 0 Then
                            ' Drops the last character. An empty text is left unchanged.
                            VoiceAuthNumberPadText = Left(VoiceAuthNumberPadText, Len(VoiceAuthNumberPadText) - 1)
                        End If
                    ' "Next" needs at least one digit. It clears the charge-amount pad, sets the
                    ' voice-auth captions, then swaps the two pads. Any other button id only
                    ' clears the error.
                    Case 100
                        'next
                        If Len(VoiceAuthNumberPadText) > 0 Then

                            ChargeAmountNumberPadText = String.Empty
                            ChargeAmountHeaderText = "ENTER THE VOICE AUTH CHARGE AMOUNT"

                            IDEntryConfirmationTopHeaderText = "VOICE AUTH CONFIRMATION"
                            IDEntryConfirmationCenterText = "VOICE AUTH"
                            ConfirmationProcessButtonText = "PROCESS VOICE AUTH"

                            ChargeAmountNumberPadVisible = True
                            VoiceAuthNumberPadVisible = False
                        Else
                            VoiceAuthErrorVisible = True
                        End If
                End Select

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try


        End Sub

        '#End Region

        ' #Region "Public Functions"
        Public Sub ClearResponseFields()
            ' Returns the response screen to its defaults: overlays hidden, the balance-due banner
            ' red with the alert icon, and all ten label/value pairs emptied.
            Try
                ReversalFromResponseButtonVisible = False
                TransactionResultHeaderText = String.Empty
                ResponseFooterText = String.Empty
                ResponseBalanceDueText = String.Empty
                ResponseBalanceDueBackground = "Red"
                ResponseBalanceDueIconData = AlertIcon
                ResponseFooterVisible = False
                OverrideDuplicateVisible = False
                ResponseBalanceDueVisible = False

                ResponseFieldText1 = String.Empty
                ResponseFieldText2 = String.Empty
                ResponseFieldText3 = String.Empty
                ResponseFieldText4 = String.Empty
                ResponseFieldText5 = String.Empty
                ResponseFieldText6 = String.Empty
                ResponseFieldText7 = String.Empty
                ResponseFieldText8 = String.Empty
                ResponseFieldText9 = String.Empty
                ResponseFieldText10 = String.Empty

                ResponseFieldValue1 = String.Empty
                ResponseFieldValue2 = String.Empty
                ResponseFieldValue3 = String.Empty
                ResponseFieldValue4 = String.Empty
                ResponseFieldValue5 = String.Empty
                ResponseFieldValue6 = String.Empty
                ResponseFieldValue7 = String.Empty
                ResponseFieldValue8 = String.Empty
                ResponseFieldValue9 = String.Empty
                ResponseFieldValue10 = String.Empty

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        Public Sub LoadManager(Optional managerButtonId As Integer = 0)
            Try
                ' Manager mode opens with no button selected, showing the manager buttons instead
                ' of the sale buttons.
                SelectedManagerButtonId = 0

                SaleButtonsVisible = False
                ManagerButtonsVisible = True
                ' Under PreAuth processing the gratuity button reads as a capture action.
                ' Otherwise it reads as add tip.
                AddGratuityButtonText = If(CCProcessingMethod() = CCTransMethod.PreAuth, TT_CAPTURE, TT_ADDTIP)
                HideAllScreens()

                ' For either Datacap method a fresh DatacapRequest is created, so no data from a
                ' previous request carries over.
                If ccMethod() = tCCProcessingMethod.Datacap Or ccMethod() = tCCProcessingMethod.DatacapP2PE Then
                    DataCapRequest = New DatacapRequest
                End If

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try


        End Sub

        '#End Region

    End Class

End Namespace
