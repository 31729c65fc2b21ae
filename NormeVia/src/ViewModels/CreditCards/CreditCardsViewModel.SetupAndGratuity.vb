' Sets up the credit card screen and starts the add-gratuity flow. InitialSetup reads numeric and
' boolean settings and one registry value, then derives the fee message, the button captions and
' which buttons are visible from the active processing method. AddGratuityFromResponse reloads the
' transaction named in DataCapRequest and then sends navigation messages. AddGratuityTransaction
' chooses a gratuity routine based on the processing method. Each method logs its exceptions
' rather than throwing them to the caller.
Imports System.Threading.Tasks
Imports Welsanex
Imports LormeTia
Imports LormeTia.Constants
Imports LormeTia.StandardMessages
Imports LormeTia.IntegratedMarketing.ResponseObjects
Imports NormeVia.ViewModels.Base
Imports PosExtensions
Imports SettingsHelpers
Imports Xamarin.Essentials
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.Input

Namespace ViewModels.CreditCards
    Partial Public Class CreditCardsViewModel
        Inherits BaseViewModel

#Region " Initialize "

        ''' <summary>
        ''' Returns True once every setting is read and applied. On an exception it logs the error
        ''' and returns False, and any fields assigned before the failure keep their new values.
        ''' </summary>
        Public Async Function InitialSetup() As Task(Of Boolean)
            Try

                CreditCardProcessingFees = Await GetNumericSetting("CreditCardProcessingFees")
                CreditCardProcessingFeeOnTips = Await GetBooleanSetting("CreditCardProcessingFeeOnTips")
                If CreditCardProcessingFees > 0 Then
                    ' For example, a fee of 3 with tips excluded gives "3% " followed by the
                    ' processing fee text and then the tips-excluded text in parentheses. When
                    ' tips are included, the parenthesised part is left off.
                    ProcessingFeeMessage = CreditCardProcessingFees & "% " & TT_PROCESSINGFEEMESSAGE & If(CreditCardProcessingFeeOnTips, "", " (" & TT_TIPSEXCLUDEDMESSAGE & ")")
                Else
                    ProcessingFeeMessage = String.Empty
                End If
                ' The add-tip button is hidden only for the credit card terminal method.
                AddTipButtonVisible = ccMethod() <> tCCProcessingMethod.CreditCardTerminal
                ' The button is enabled only when the registry value is exactly "1". Any other
                ' value, or a missing one, leaves it hidden.
                ResultsAddTipButtonVisible = RegRead("CreditCards", "AddTipCaptureButton") = "1"
                ' In capture mode the gratuity button is labelled as a capture; otherwise it reads
                ' as adding a tip.
                AddGratuityButtonText = If(CCProcessingMethod() = CCTransMethod.Capture, TT_CAPTURE, TT_ADDTIP)
                PleaseWaitArrowsVisible = True
                PleaseWaitCreditCardTerminalVisible = False
                BatchButtonVisible = ccMethod() = tCCProcessingMethod.Datacap Or ccMethod() = tCCProcessingMethod.NewGenEPX Or ccMethod() = tCCProcessingMethod.CreditCardTerminal
                ' Zero gratuities is offered only for Datacap and NewGenEPX. Batch and reversal
                ' also include the terminal method.
                ZeroGratuitiesButtonVisible = ccMethod() = tCCProcessingMethod.Datacap Or ccMethod() = tCCProcessingMethod.NewGenEPX
                PleaseWaitBackgroundColor = "Yellow"
                PleaseWaitForegroundColor = "Black"
                AutomaticCardSwipe = Await GetBooleanSetting("AutomaticCardSwipe")

                'Tab Response
                openBarTabsListHideOpenPreAuths = Await GetBooleanSetting("OpenBarTabsListHideOpenPreAuths")
                defaultBarTabAmount = Await GetNumericSetting("DefaultBarTabAmount")
                ReversalButtonVisible = ccMethod() = tCCProcessingMethod.Datacap Or ccMethod() = tCCProcessingMethod.NewGenEPX Or ccMethod() = tCCProcessingMethod.CreditCardTerminal
                ReversalFromResponseButtonVisible = False
                TransactionsListFilterButtonVisible = CCProcessingMethod() = CCTransMethod.Capture

                ' CInt rounds half to even, so a stored 2.5 becomes 2 and 3.5 becomes 4.
                BarTabPreset1 = CInt(Await GetNumericSetting("BarTabPreset1"))
                BarTabPreset2 = CInt(Await GetNumericSetting("BarTabPreset2"))
                BarTabPreset3 = CInt(Await GetNumericSetting("BarTabPreset3"))
                BarTabPreset4 = CInt(Await GetNumericSetting("BarTabPreset4"))

                'To Set Datacap gratuity prompts for add tip module for Iphone and Ipad
                DatacapGratuityPrompt1 = CInt(Await GetNumericSetting("DatacapGratuityPrompt1"))
                DatacapGratuityPrompt2 = CInt(Await GetNumericSetting("DatacapGratuityPrompt2"))
                DatacapGratuityPrompt3 = CInt(Await GetNumericSetting("DatacapGratuityPrompt3"))
                DatacapGratuityPrompt4 = CInt(Await GetNumericSetting("DatacapGratuityPrompt4"))

                If ccMethod() = tCCProcessingMethod.Datacap Or ccMethod() = tCCProcessingMethod.NewGenEPX Then
                End If

                Return True
            Catch ex As Exception
                WriteErrorLog(ex)
                Return False
            End Try
        End Function

#End Region

#Region " AddGratuity "

        ''' <summary>
        ''' Does nothing unless the method is Datacap or NewGenEPX.
        ''' </summary>
        Private Async Function AddGratuityFromResponse() As Task
            Try

                If ccMethod() = tCCProcessingMethod.Datacap Or ccMethod() = tCCProcessingMethod.NewGenEPX Then
                    With DataCapRequest

                        ' The user id comes from the signed-in user. The transaction id, bar-tab
                        ' flag and reload flag come from the pending DataCapRequest.
                        Await LoadAddGratuityTransaction(CurrentUser.UserId, .NewCCTransactionId, .IsBarTab, .ReloadOrdersList, False)

                        ' The pop message is sent before the push, so the gratuity options page is
                        ' requested after the current page is removed.
                        WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage())
                        WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.GratuitiesOptionsPage})

                    End With
                End If

            Catch ex As Exception
                WriteErrorLog(ex)
            End Try
        End Function

        ''' <summary>
        ''' Only NewGenEPX runs a gratuity routine. Every other method passes through without doing
        ''' anything, and errors are logged, not reported to the caller.
        ''' </summary>
        Private Async Function AddGratuityTransaction() As Task
            Try
                Select Case ccMethod()
                    Case tCCProcessingMethod.Datacap, tCCProcessingMethod.CreditCardTerminal
                        'NA
                    Case tCCProcessingMethod.NewGenEPX
                        Await ProcessAddGratuityDCDirect()
                    Case tCCProcessingMethod.Magensa, tCCProcessingMethod.NotSet
                        'NA
                    Case Else
                        'NA
                End Select

            Catch ex As Exception
                WriteErrorLog(ex)
            End Try
        End Function

#End Region

    End Class
End Namespace
