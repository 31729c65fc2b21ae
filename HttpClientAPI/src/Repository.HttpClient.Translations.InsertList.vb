' Calls the translations endpoints of the web API with GET requests and reads each JSON reply
' straight from the response stream through the serializer. Both methods catch every failure,
' whether transport, non-success status or malformed JSON, log it through ErrorLog and return a
' fallback instead of throwing, so callers cannot tell an error from a genuine False or empty
' result.
Imports System.IO
Imports System.Net.Http
Imports System.Threading.Tasks
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

#Region "Async Translations"

    Public Async Function InsertTranslation(ByVal englishText As String) As Task(Of Boolean)
        Try
            ' The screen identifier is fixed at 0 for every inserted text.
            Dim param As String = "screenID=0"
            ' Null text is sent as an empty value, and escaping keeps characters such as & or =
            ' from splitting the query, so "A&B" travels as A%26B.
            param &= "&englishText=" & Uri.EscapeDataString(If(englishText, String.Empty))
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "translations/insertmissingtranslation?" & param)
            ' Turns any non-success status into an exception, which the Catch converts to False.
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jreader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function GetTranslations(ByVal languages As String) As Task(Of IEnumerable(Of TranslationsReference))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "translations/translations?languages=" & languages)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jreader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of TranslationsReference))(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list rather than Nothing lets callers enumerate the result without a null
            ' check.
            Return New List(Of TranslationsReference)
        End Try
    End Function

#End Region

End Class
