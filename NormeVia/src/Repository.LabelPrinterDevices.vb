' Fetches label printer device settings through the HTTP client and replaces the stored setting
' list with a new list built from them.
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository
    Implements System.ComponentModel.INotifyPropertyChanged, IRepository

    Private Async Function GetLabelPrinterDeviceSettings() As Task


        Try

            Dim userList = Await HttpClient.GetLabelPrinterDeviceSettings()
            LabelPrinterDeviceSettings = New List(Of LabelPrinterDeviceSetting)(userList)

        Catch ex As Exception
            ' A failure is only logged, so the previously stored list is left unchanged.
            ErrorLog.WriteErrorLog(ex)
        End Try


    End Function


End Class
