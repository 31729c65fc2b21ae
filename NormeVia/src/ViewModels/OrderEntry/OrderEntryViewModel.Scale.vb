' Drives the scale panel in order entry. A button dispatcher toggles panels and weight modes,
' builds a typed weight digit by digit, and submits either the scale reading or the typed value.
' Submitted weights go through ChangeWeight, which either re-weighs an existing bulk item or adds
' a new one, then closes the panel. Failures are logged, not rethrown. A separate routine returns
' inventory for every item and modifier on a set of guest checks.
Imports LormeTia
Imports System.Collections.ObjectModel
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions
Imports LormeTia.OrderEntry
Imports LormeTia.StandardMessages
Imports SettingsHelpers
Imports NormeVia.ViewModels.Base

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

    Private Async Function SetScale() As Task

    End Function


    Public Async Function ReadWeightSerialPort() As Task
        Try
            If Debugger.IsAttached Then
                Return
            End If


        Catch ex As IO.IOException
            ' Input/output errors are also shown to the user as an error notification, while other
            ' exceptions are only logged.
            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Title = "Serial Port Error", .Message = ex.Message, .MessageType = NotificationMessageType.Error})
            WriteErrorLog(ex)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function ScaleButtonClicked(buttonId As String) As Task
        Try


            ' The error flag is cleared on every press, so it only shows for the press that hit
            ' the input limit.
            ScaleWeightErrorVisible = False

            ' ToUpper makes the match case-insensitive, and a null id throws here and is logged.
            Select Case buttonId.ToUpper
                Case "CANCEL"
                    ScaleVisible = False
                Case "CONTINUE"


                    ' Continue submits the stored scale reading, not the typed value.
                    Await ChangeWeight(_weight)

                Case "SETTINGS"
                    ScaleSettingsVisible = Not ScaleSettingsVisible
                Case "SCALEWEIGHT"
                    WeightMode = eWeightMode._scaleWeight
                    ScaleNumberPadVisible = False
                Case "MANUALWEIGHT"
                    WeightMode = eWeightMode._manualWeight
                    ScaleNumberPadVisible = True
                Case "ENABLESCALE"
                    ScaleEnabled = True
                    Await SetScale()
                Case "DISABLESCALE"
                    ScaleEnabled = False

                Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0"

                    Dim manualWeightText As String = ""

                    ' Once the limit is reached, further digits are rejected and the text stays
                    ' unchanged.
                    If Len(ManualWeight) < NumberPadInputLimit Then
                        manualWeightText = ManualWeight & buttonId
                        ' Adding 48 turns the digit into its character code, so "7" gives 55.
                        ManualWeight = _settleScreenClasses.CurrencyField(manualWeightText, CInt(CDbl(buttonId) + 48), True)
                    Else

                        ScaleWeightErrorVisible = True

                    End If

                    ' The add button stays disabled until the formatted text parses to a value
                    ' above zero, so "0" keeps it off.
                    ScaleManualAddItemEnabled = IsNumeric(ManualWeight) AndAlso CDbl(ManualWeight) > 0

                Case "100"

                    If IsNumeric(ManualWeight) AndAlso CDbl(ManualWeight) > 0 Then
                        Await ChangeWeight(CDbl(ManualWeight))
                    Else
                        WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With {.BackgroundColor = "red", .TextColor = "white", .Text = "Enter the weight to continue"})
                    End If

                Case "99"

                    ManualWeight = ""
                    ScaleManualAddItemEnabled = False

                Case "ZERO"


                    ZeroScaleSerialPort()

                Case "CLEARLOG"

                    ScaleSerialPortLog = String.Empty


            End Select
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function ChangeWeight(weight As Double) As Task

        Try

            ' IsWeightChange picks whether to update an existing bulk item or add a new one.
            If IsWeightChange Then
                Await BulkItemWeightChange(weight)
            Else
                Await AddBulkItem(weight)
            End If


            ' The panel closes only when the update succeeded, because an exception skips this
            ' line.
            ScaleVisible = False

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Calls run one after another, so a failure returns False while earlier returns stay applied.
    ''' </summary>
    Private Async Function ClearExistingInventoryUsage(guestCheckList As ObservableCollection(Of GuestCheck)) As Task(Of Boolean)
        Try

            For Each guestCheck In guestCheckList
                For Each orderItem In guestCheck.OrderItems
                    Await HttpClient.ReturnItemsToInventory(orderItem.TicketDetailsId, True, CurrentOrderInfo.TicketId)
                    For Each modifier In orderItem.Modifiers
                        Await HttpClient.ReturnItemsToInventory(modifier.TicketDetailsId, True, CurrentOrderInfo.TicketId)
                    Next


                Next
            Next
            Return True
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
End Namespace
