Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers

''' <summary>
''' Label printing: queues one label print job per item for the station that drives the label
''' printers.
''' </summary>
Public Class _labelPrint

    ''' <summary>
    ''' Queues a job for every item whose label printer is enabled: the item name, with its
    ''' modifiers when LabelPrintModifiers is set, then the guest name and the item notes, and a
    ''' count of the item's quantity (at least one). Returns False when saving failed.
    ''' </summary>
    Public Shared Async Function SaveLabels(order As Ticket, labelPrinterSettings As LabelPrinterSettings, labelPrinterDeviceSettings As IEnumerable(Of LabelPrinterDeviceSetting), items As List(Of PrepPrinterOrderItem)) As Task(Of Boolean)
        Try
            Using db As New AppDBContext
                For Each item In items
                    Dim printerId As Integer = item.PrinterId
                    If Not labelPrinterDeviceSettings.Any(Function(x) x.LabelPrinterId = printerId AndAlso x.IsEnabled.GetValueOrDefault) Then Continue For

                    Dim label As String = item.ItemName
                    If labelPrinterSettings.LabelPrintModifiers AndAlso item.Modifiers IsNot Nothing Then
                        For Each modifier In item.Modifiers
                            label &= vbCrLf & "  " & modifier.ItemName
                        Next
                    End If
                    If Not String.IsNullOrEmpty(item.GuestName) Then label &= vbCrLf & item.GuestName
                    If Not String.IsNullOrEmpty(item.ItemNotes) Then label &= vbCrLf & item.ItemNotes

                    db.LabelPrintJobs.Add(New LabelPrintJob With {.Label = label, .LabelPrinterId = printerId, .Count = Math.Max(1, CInt(item.ItemQty)),
                                          .TimeStamp = Now, .IsPrinted = False, .StoreId = If(order.StoreId, String.Empty)})
                Next
                Await db.SaveChangesAsync()
            End Using
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SaveLabels")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Queues one label with the given text for one label printer; nothing when the printer is not
    ''' configured or not enabled.
    ''' </summary>
    Public Shared Sub PrintLabel(labelPrinterDeviceSetting As LabelPrinterDeviceSetting, label As String, labelPrinterSettings As LabelPrinterSettings)
        Try
            If labelPrinterDeviceSetting Is Nothing OrElse Not labelPrinterDeviceSetting.IsEnabled.GetValueOrDefault Then Return
            Using db As New AppDBContext
                db.LabelPrintJobs.Add(New LabelPrintJob With {.Label = label, .LabelPrinterId = labelPrinterDeviceSetting.LabelPrinterId, .Count = 1,
                                      .TimeStamp = Now, .IsPrinted = False, .StoreId = String.Empty})
                db.SaveChanges()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrintLabel")
        End Try
    End Sub

End Class
