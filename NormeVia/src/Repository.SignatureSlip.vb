' Asks the server for SevenShifts and UberEats settings, and sends credit card signature slips to
' the tablet's receipt printer. The slip text is rendered by the server through HttpClient. Each
' returned slip is saved back to the server as a tablet server print job, and the user sees a
' snack bar for it. Every method logs and swallows its own exceptions, so callers never see a
' failure.
Imports LormeTia.Enums
Imports SettingsHelpers
Imports PosExtensions.Utilities
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia.StandardMessages
Imports System.Drawing.Printing
Imports Welsanex.Modal.BasicMessageModal
Imports NormeVia.TipsManagement
Imports PosExtensions.Fiserv
Imports PosExtensions.Ingenico
Imports LormeTia
Imports NormeVia.EnableMobilityModal
Imports MobileEntities
Imports System.Linq.Expressions
Imports PosExtensions.Mobility
Imports System.Timers
Imports PosExtensions.MaxMoblie
Imports NormeVia.PaymentModals
Imports NormeVia.PopupDiscountPicker

Partial Public Class Repository

#Region "Standard Props"

#End Region

#Region "Standard fields"

#End Region

#Region "Observable Properties"

#End Region

#Region "Observable Commands"

#End Region

#Region "Constructor"
#End Region

#Region "Initialize"

#End Region

#Region "Standard methods"

#End Region

#Region "Events"

#End Region

#Region "View Model"
#End Region

#Region "View Model Group 2"
#End Region

#Region "SevenShifts"

    ''' <summary>
    ''' Stores the fetched settings in SevenShiftsSettings. SevenShiftsApi is only rebuilt when the
    ''' integration is enabled; otherwise it keeps whatever value it held before.
    ''' </summary>
    Private Async Function GetSevenShiftsSettings() As Task
        Try
            SevenShiftsSettings = Await HttpClient.GetSevenShiftsSettings()
            ' If the server returns Nothing, this line throws, and the Catch below logs it.
            If SevenShiftsSettings.SevenShiftsEnabled Then
                SevenShiftsApi = New PosExtensions.SevenShifts.SevenShiftsApi(SevenShiftsSettings)
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region


#Region "UberEats Settings"

    ''' <summary>
    ''' If the fetch fails, the error is logged and UberEatsSettings keeps its previous value.
    ''' </summary>
    Private Async Function GetUberEatsSettings() As Task
        Try
            UberEatsSettings = Await HttpClient.GetUberEatsSettings()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

#Region "Receipt Printing"

#End Region

#Region "Slave Order Updates"

#End Region

#Region "Master Order Updates"


#End Region

#Region "Credit Card Signature Slip Printouts"

    ''' <summary>
    ''' Gets the slip text from the server, builds one shared job name, then queues one print job
    ''' per returned string on the tablet receipt printer.
    ''' </summary>
    Public Async Function PrintSignatureSlip(orderId As Integer,
                                             reprint As Boolean,
                                             transactionId As Integer,
                                             creditCardSignatureSlipSettings As CreditCardSignatureSlipSettings,
                                             receiptPrinterSettings As ReceiptPrinterSettings,
                                             signatureSlipType As eSignatureSlipType) As Task Implements IRepository.PrintSignatureSlip
        Try
            ' Always True here, so the server is always told the request comes from a tablet.
            Dim isTablet = True
            Dim strings = Await HttpClient.PrintCreditCardSignatureSlip(orderId, reprint, transactionId,
                                                                        creditCardSignatureSlipSettings,
                                                                        receiptPrinterSettings,
                                                                        signatureSlipType, isTablet)


            ' For example, transaction 42 as a customer copy gives "Signature Slip 42 - Customer
            ' Copy". Any other slip type keeps the bare "Signature Slip 42".
            Dim jobName = $"Signature Slip {transactionId}"
            Select Case signatureSlipType
                Case eSignatureSlipType.CustomerCopy
                    jobName &= " - Customer Copy"
                Case eSignatureSlipType.MerchantCopy
                    jobName &= " - Merchant Copy"
                Case Else
                    Exit Select
            End Select


            ' An empty result queues nothing and shows no snack bar.
            For Each slip In strings

                Dim printJob As New TabletServerPrintJob

                printJob.DocumentName = jobName
                ' The job is stored as not yet printed.
                printJob.IsPrinted = False
                printJob.PrinterId = GetTabletReceiptPrinterId()
                printJob.ReportText = slip
                printJob.TimeStamp = Now

                Await HttpClient.SaveTabletServerPrintJob(printJob)

                ' Sent only after this slip's save succeeds. A failed save skips this message and
                ' every remaining slip.
                WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {
            .BackgroundColor = "white",
            .TextColor = "black",
            .Text = "Signature slip sent to receipt printer"
        })

            Next
        Catch ex As Exception
            ' Slips already saved before the failure stay queued.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

#End Region

#Region "Rest Timer"


#End Region

#Region "Credit Card Auth"


#End Region

#Region "Order Methods"


#End Region

#Region "Order Utilities"

#End Region

#Region "Cash Drawer"

#End Region

#Region "Translations"

#End Region

End Class
