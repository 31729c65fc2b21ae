' Two settings calls share one pattern. Each builds a query string, sends a GET to "settings/"
' plus the name from GetAsyncMethodName(), throws on a non-success status, then streams the JSON
' reply through the shared serializer. Errors are logged and replaced by a fallback value: an
' empty list or False.
Imports LormeTia
Imports Newtonsoft.Json
Imports HttpClientAPI.Classes.Services
Imports SettingsHelpers
Imports PosExtensions
Imports System.IO
Imports LormeTia.Enums

Partial Public Class Repository

    Public Async Function GetPropertyGridSettings(parentCategoryId As eLocationSettingCategory, dataType As eLocationSettingDataType) As Task(Of IEnumerable(Of SettingInfoDTO))
        Try
            ' Enum values are sent as their integer codes, so the client and server enums must
            ' keep the same numbering.
            Dim parameters = "parentCategoryId=" & CInt(parentCategoryId)
            parameters += "&dataType=" & CInt(dataType)
            Dim response = Await HttpClient.GetAsync(BaseAddress & "settings/" & GetAsyncMethodName() & "?" & parameters)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync(),
            sr As New StreamReader(stream),
            jsonTextReader As New JsonTextReader(sr)
                Return serializer.Deserialize(Of IEnumerable(Of SettingInfoDTO))(jsonTextReader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list lets callers iterate without a null check, but it looks the same as
            ' having no settings.
            Return New List(Of SettingInfoDTO)
        End Try
    End Function

    Public Async Function SaveVectorImage(itemType As eItemTypeId, itemId As Integer, vectorImage As String) As Task(Of Boolean)
        Try
            Dim parameters = "itemType=" & CInt(itemType)
            parameters += "&itemId=" & itemId
            ' Nothing becomes an empty string, and EscapeDataString stops characters such as & or
            ' = in the image text from splitting the query.
            parameters += "&vectorImage=" & Uri.EscapeDataString(If(vectorImage, String.Empty))
            Dim response = Await HttpClient.GetAsync(BaseAddress & "settings/" & GetAsyncMethodName() & "?" & parameters)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync(),
            sr As New StreamReader(stream),
            jsonTextReader As New JsonTextReader(sr)
                Return serializer.Deserialize(Of Boolean)(jsonTextReader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
