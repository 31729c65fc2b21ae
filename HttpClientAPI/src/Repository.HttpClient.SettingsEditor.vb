' Fetches the receipt printer list from the settingsEditor endpoint and deserializes the JSON
' stream straight into DataServiceReceiptPrinter objects. A non-success status throws, and any
' exception is logged and turned into an empty list.
Imports LormeTia
Imports Newtonsoft.Json
Imports HttpClientAPI.Classes.Services
Imports SettingsHelpers
Imports PosExtensions
Imports System.IO
Imports LormeTia.Enums

Partial Public Class Repository

    Public Async Function GetDataServiceReceiptPrinters() As Task(Of IEnumerable(Of DataServiceReceiptPrinter))
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "settingsEditor/GetDataServiceReceiptPrinters")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync(),
              streamReader As New StreamReader(stream),
              jsonTextReader As New JsonTextReader(streamReader)
                ' Reading from the stream avoids loading the whole body into one string first.
                Return serializer.Deserialize(Of IEnumerable(Of DataServiceReceiptPrinter))(jsonTextReader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of DataServiceReceiptPrinter)
        End Try
    End Function

End Class
