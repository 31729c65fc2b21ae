' Loads every label printer device setting row from the database context asynchronously, logging
' any failure and returning Nothing rather than throwing.
Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers

Public Class LabelPrinterHelpers

    Public Shared Async Function GetLabelPrinterDeviceSettings() As Task(Of IEnumerable(Of LabelPrinterDeviceSetting))
        Try
            Using _ampDb = New AppDBContext

                Dim result = Await _ampDb.LabelPrinterDeviceSettings.ToListAsync()

                Return result

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


End Class
