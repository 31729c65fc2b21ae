' Routes delivery-screen button presses, matched by id, to changes in the view model's panel
' visibility flags and to awaited loaders for drivers, deliveries and device registrations.
' Validation problems in device registration are raised as alert notifications through the default
' weak-reference messenger instead of being thrown. Any exception raised by a case is caught and
' written to the error log, so callers never see a failure.
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports CloudClient
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers

Partial Public Class DeliveriesViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' The id is upper-cased before matching, so button ids are case-insensitive. An id that
    ''' matches no case does nothing, and a null id throws inside the Try and is only logged.
    ''' </summary>
    Private Async Function MainButtonClicked(ByVal buttonId As String) As Task
        Try
            Select Case buttonId.ToUpper()

                Case "DEACTIVATEDRIVERDEVICE"

                Case "CANCELDEVICESTATUS"
                    DeviceDetailsStatusVisible = False

                Case "HIDEDEVICEDETAILSSTATUS"
                    DeviceDetailsStatusVisible = False
                    ' Zero clears the selected device, both here and when the location history is
                    ' hidden.
                    SelectedDeviceCode = 0

                Case "HIDELOCATIONHISTORY"
                    LocationHistoryVisible = False
                    SelectedDeviceCode = 0

                Case "HIDEDEVICES"
                    DeviceDetailsVisible = False

                Case "MOBILEDEVICES"
                    ' Location history is hidden before device details are shown, and
                    ' registrations are fetched after the panel is already visible.
                    LocationHistoryVisible = False
                    DeviceDetailsVisible = True
                    Await GetDeliveryAppRegistrations()

                Case "ADDNEWDEVICEREGISTRATION"
                    ' Zero is the "no driver chosen" value that the submit case rejects.
                    NewDeviceRegistrationSelectedDriverId = 0
                    NewDeviceRegistrationVisible = True
                Case "HIDENEWDEVICEREGISTRATION"
                    NewDeviceRegistrationVisible = False

                Case "EDITVERIFICATIONCODE"
                    ' Opens a numeric keyboard capped at 6 characters, seeded with the current
                    ' verification code.
                    ShowKeyboard(eOnScreenKeyboardType.Numeric, "ENTER THE 6 DIGIT VERIFICATION CODE", 6, "", NewDeviceVerificationCode, 0, False)

                Case "CANCELNEWDEVICEREGISTRATION"
                    NewDeviceRegistrationSelectedDriverId = 0
                    NewDeviceVerificationCode = String.Empty
                    NewDeviceRegistrationVisible = False

                Case "SUBMITNEWDEVICEREGISTRATION"
                    ' A driver id of zero means none was picked, so an alert is sent and nothing
                    ' is saved.
                    If NewDeviceRegistrationSelectedDriverId = 0 Then
                        Dim tt As String = String.Concat(TT_VERIFICATIONCODE, " ", TT_ERROR)
                        Dim msg As String = TT_SELECTTHEDRIVER
                        WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = msg, .MessageType = NotificationMessageType.Alert, .Title = tt})
                        Exit Function
                    End If
                    ' Both checks must pass before saving, for example "12345" fails the length
                    ' test and "12a456" fails IsNumeric.
                    If Not IsNumeric(NewDeviceVerificationCode) OrElse Len(NewDeviceVerificationCode) <> 6 Then
                        Dim tt As String = String.Concat(TT_VERIFICATIONCODE, " ", TT_ERROR)
                        Dim msg As String = "Please enter the 6 digit verification code and try again"
                        WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = msg, .MessageType = NotificationMessageType.Alert, .Title = tt})
                        Exit Function
                    End If
                    Await SaveDeliveryAppRegistration()

                Case "GETALLDEVICES"
                    Await GetAllDevices()

                Case "CANCELNEWDELIVERY"
                    ' Closes the deliveries screen and refreshes the orders list with the
                    ' DeliveriesSelectDriver filter value 3; the CANCELINOUT case does the same.
                    ServiceReferences.MainWindowRef.DeliveriesVisible = False
                    ServiceReferences.OrdersListRef.GetOrdersCommand.Execute(PosEnums.iTaskPanelButtons.DeliveriesSelectDriver)

                Case "CHANGEDRIVER"
                    ' Clears the chosen driver and unselects every open delivery's button so
                    ' selection starts over.
                    SelectedDriverID = 0
                    For Each d As OpenDelivery In OpenDeliveries
                        d.ButtonIsSelected = False
                    Next

                Case "CONTINUENEWDELIVERY"
                    Await StartDelivery()

                Case "CANCELDRIVERSELECT"
                    ' Returns to the check-in/out chooser, hiding both sub-panels.
                    CheckInOutVisible = True
                    CheckOutVisible = False
                    CheckInVisible = False

                Case "CANCELINOUT"
                    ServiceReferences.MainWindowRef.DeliveriesVisible = False
                    ServiceReferences.OrdersListRef.GetOrdersCommand.Execute(PosEnums.iTaskPanelButtons.DeliveriesSelectDriver)

                Case "SENDOUT"
                    ' Open deliveries and drivers are awaited in turn before the check-out panel
                    ' is shown, and any earlier driver choice and its active deliveries are
                    ' cleared.
                    Await GetOpenDeliveries()
                    Await GetDrivers()
                    SelectedDriverID = 0
                    DriverActiveDeliveries.Clear()
                    CheckOutVisible = True
                    CheckInOutVisible = False

                Case "CHECKIN"
                    Await GetOpenDeliveries()
                    Await GetDrivers()
                    SelectedDriverID = 0
                    CheckInVisible = True
                    CheckInOutVisible = False

                Case "OPENCLOSEDBUTTON"
                    ' The flag is flipped before the active deliveries are reloaded.
                    OpenClosedButtonIsClosed = Not OpenClosedButtonIsClosed
                    Await GetActiveDriverDeliveries()

                Case "CHECKINALL"
                    Await CheckInAllOrders()

                Case "ENDSHIFT"

            End Select
        Catch ex As Exception
            ' Errors are logged, not rethrown, so the returned task completes normally.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' The orders list filter the delivery screen goes back to: the Delivery order type (id 3).
    ''' </summary>
    Private Class PosEnums
        Public Enum iTaskPanelButtons
            DeliveriesSelectDriver = 3
        End Enum
    End Class
End Class
