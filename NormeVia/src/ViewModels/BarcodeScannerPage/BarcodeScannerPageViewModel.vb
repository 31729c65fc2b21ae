' Forwards a scanned barcode to one of three inventory page view models, chosen by
' BarcodeRequestType and resolved from the shared Ioc container. BarcodeRequestType must be set
' before ProcessBarcode is called.
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports NormeVia.ViewModels.Inventory
Imports SettingsHelpers

Namespace ViewModels.BarcodeScannerPage
    Public Class BarcodeScannerPageViewModel
        Public Property BarcodeRequestType As BarcodeRequestType

        Public Async Function ProcessBarcode(barcode As String) As Task
            Try
                ' Any other BarcodeRequestType value matches no case, so the barcode is ignored.
                Select Case BarcodeRequestType
                    Case BarcodeRequestType.InventoryReceive
                        Await Ioc.Default.GetRequiredService(Of InventoryReceivePageViewModel)().BarcodeScanned(barcode)
                    Case BarcodeRequestType.InventoryCount
                        Await Ioc.Default.GetRequiredService(Of InventoryCountPageViewModel)().BarcodeScanned(barcode)
                    Case BarcodeRequestType.InventoryShrinkage
                        Await Ioc.Default.GetRequiredService(Of InventoryShrinkagePageViewModel)().BarcodeScanned(barcode)
                End Select
            Catch ex As Exception
                ' Exceptions, including a missing service registration from GetRequiredService,
                ' are logged and swallowed, so the returned task always completes normally.
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function
    End Class
End Namespace
