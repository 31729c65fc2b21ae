' Handles the cash tips number pad shown at clock-out, prints a time card after clock-out, and
' checks a scheduling rule before clock-in. Digits are added to CashGratuityDeclarationText
' through a currency formatting helper. Enter checks that the text is numeric and, when
' enforcement is on, that it meets the user's minimum. It then clocks out, passes ClockOut's
' result to SaveGratuities and switches to the status screen. Each method catches exceptions and
' writes them to the error log instead of throwing.
Imports System.Net.Http
Imports LormeTia
Imports LormeTia.DataServiceDTOs
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports HttpClientAPI
Imports PosExtensions
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports Xamarin.Forms

Partial Public Class TimeClockViewModel
    Inherits BaseViewModel


#Region "NumberPad"


    Private Async Function CashGratuityDeclarationNumberPadButtonClicked(buttonId As Integer) As Task
        Try

            ' Reset the error flag on every key press so an earlier failure marker disappears once
            ' the user presses another key.
            CashGratuityDeclarationErrorVisible = False

            Select Case buttonId

                Case 99 'clear
                    CashGratuityDeclarationText = ""
                    OnPropertyChanged("CashGratuityDeclarationText")

                Case 100 'enter

                    ' IsNumeric is False for empty text, so pressing enter with nothing typed
                    ' takes the Else branch and prompts for an amount.
                    If IsNumeric(CashGratuityDeclarationText) = True Then

                        ' Without enforcement, any numeric amount, including zero, is accepted.
                        If TimeClockEnforceMinimumCashTipsDeclaration = False Then

                            ' Clock-out must finish first because its returned integer is passed
                            ' to SaveGratuities.
                            Dim mClockOut As Integer = Await ClockOut()
                            Await SaveGratuities(mClockOut)

                            HideAllScreens()
                            CurrentStatusVisible = True

                        Else

                            ' The comparison is inclusive: with a minimum of 20, entering 15 shows
                            ' the snackbar, while 20 or more proceeds.
                            If CDbl(CashGratuityDeclarationText) >= CurrentUser.TipsDeclaration.CashTipsMinimum Then

                                Dim mClockOut As Integer = Await ClockOut()
                                Await SaveGratuities(mClockOut)

                                HideAllScreens()
                                CurrentStatusVisible = True

                            Else

                                WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {
                                            .Text = "Enter at least the minimum cash tips amount and try again",
                                            .BackgroundColor = "red",
                                            .TextColor = "white"
                                        })

                                CashGratuityDeclarationErrorVisible = True
                                ' Returning keeps the declaration screen open so the user can fix
                                ' the amount without being clocked out.
                                Return

                            End If

                        End If

                    Else

                        WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {
                                    .Text = "Enter the cash tips amount and try again",
                                    .BackgroundColor = "red",
                                    .TextColor = "white"
                                })

                        CashGratuityDeclarationErrorVisible = True
                        Return
                    End If


                Case Else
                    ' Once the text reaches NumberPadInputLimit characters, further digits are
                    ' ignored, but the property change is still raised.
                    If Len(CashGratuityDeclarationText) < NumberPadInputLimit Then

                        ' buttonId + 48 turns a digit 0–9 into its character code, so 7 becomes
                        ' 55, the code for "7".
                        CashGratuityDeclarationText = PosExtensions._settleScreenClasses.CurrencyField(_CashGratuityDeclarationText + buttonId.ToString, buttonId + 48, False)

                    End If

                    OnPropertyChanged("CashGratuityDeclarationText")
            End Select

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CashGratuityDeclarationNumberPadButtonClicked")
        End Try

    End Function

#End Region
    Private Async Function PrintClockOut() As Task
        Try

            Dim mReport As String = ""

            Dim ptc As New TimeCardTimeClockDTO

            With ptc
                .BusinessWeekStartDay = CInt(Await Me.GetNumericSetting("BusinessWeekStartDay"))
                .UserId = CurrentUser.UserId
                .UserFullName = CurrentUser.FullNameFirstLast
                .Title = TT_TIMECARD
                ' Start and end dates are left as Nothing, so the time card text comes entirely
                ' from the server call below.
                .StartDate = Nothing
                .EndDate = Nothing
            End With

            mReport += Await HttpClient.TimeClockTimeCard(ptc) 'ptc,signed in user basic info

            ' The report ends with a footer holding the current time and the clock-out notice,
            ' each centred in 40 columns.
            mReport += vbCr + vbCrLf
            mReport += MiniReportFormat.CenterLineRpt(FormatDateTime(Now), 40) + vbCrLf
            mReport += MiniReportFormat.CenterLineRpt(UCase(TT_YOUARENOWCLOCKEDOUT), 40) + vbCrLf

            MiniReportFormat.PrintMiniReport(mReport, TT_TIMECARD)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrintClockOut")
        End Try
    End Function





    Private Async Function SevenShiftsVerifyScheduleEnforcement() As Task(Of Boolean)
        Try
            ' Enforcement applies only when all three settings are on; otherwise clock-in is
            ' allowed.
            If SevenShiftsSettings.SevenShiftsEnabled = True AndAlso
                SevenShiftsSettings.SevenShiftsTimePunchEnabled = True AndAlso
                SevenShiftsSettings.SevenShiftsScheduleEnforcementEnabled = True Then

                Dim mShift As Boolean = Await Dataservice.SevenShiftsRetrieveScheduleShift()
                ' If no scheduled shift is found, an OK-only notification explains why, and False
                ' blocks clock-in.
                If mShift = True Then
                    Return True
                Else
                    WeakReferenceMessenger.[Default].Send(Of NotificationMessageInfo)(New NotificationMessageInfo() With {
                                                                                      .Message = "Clock-In is disabled because you are not scheduled to work at this time.",
                                                                                      .Title = "Clock-In Error",
                                                                                      .MessageType = NotificationMessageType.OKOnly})

                    Return False
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            ' On an exception this returns True, so a failed schedule lookup does not block
            ' clock-in.
            ErrorLog.WriteErrorLog(ex, "SevenShiftsVerifyScheduleEnforcement")
            Return True
        End Try

    End Function
End Class
