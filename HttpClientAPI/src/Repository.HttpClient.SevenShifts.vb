' Reads 7shifts settings from the sevenshifts/ endpoint, with the path completed by
' GetAsyncMethodName, and deserializes the JSON body into a SevenShiftsSettingsInfo.
Imports PosExtensions.SevenShifts
Imports System.Net.Http
Imports PosExtensions.SevenShifts.SevenShiftsApi
Imports Newtonsoft.Json
Partial Public Class Repository

#Region "7shifts"
    Public Async Function GetSevenShiftsSettings() As Task(Of SevenShiftsSettingsInfo)
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "sevenshifts/" & GetAsyncMethodName())

            response.EnsureSuccessStatusCode()

            Using responseStream As IO.Stream = Await response.Content.ReadAsStreamAsync(),
                     streamReader As New IO.StreamReader(responseStream),
                     jsonReader As New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of SevenShiftsSettingsInfo)(jsonReader)
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)

        End Try

        ' Any failure, including a non-success status, is logged and becomes Nothing, so callers
        ' must check for it before use.
        Return Nothing
    End Function
#End Region
End Class
