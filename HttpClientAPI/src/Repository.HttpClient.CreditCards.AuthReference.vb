' Looks up the post-authorization reference number for an authorization number and reads the reply
' as a JSON string. Every failure is logged and turned into the literal text "error" instead of an
' exception.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports LormeTia
Imports SharedExtensions
Imports System.Threading.Tasks
Imports SettingsHelpers
Imports SettingsHelpers.SettingsReader
Imports System.Runtime.CompilerServices
Imports SharedExtensions.Extensions

Partial Public Class Repository


    Public Async Function GetDatacapPostAuthReferenceNumberFromAuthNumber(authNumber As String) As Task(Of String)
        Try
            Dim getParams = $"authNumber={System.Net.WebUtility.UrlEncode(authNumber)}"
            ' The outer Using disposes the response once the body has been read or an exception
            ' leaves the block.
            Using httpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}creditcards/GetDatacapPostAuthReferenceNumberFromAuthNumber?{getParams}")
                httpResponseMessage.EnsureSuccessStatusCode()
                Using stream = Await httpResponseMessage.Content.ReadAsStreamAsync()
                    Using reader As New StreamReader(stream)
                        Using jsonReader As New JsonTextReader(reader)
                            Return serializer.Deserialize(Of String)(jsonReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ex.WriteErrorLog()
            ' A caller can tell a failure apart only by comparing the result with this text.
            Return "error"
        End Try

    End Function

End Class
