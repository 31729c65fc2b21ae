' Fetches discount definitions and discount assignments from fixed routes under BaseAddress
' followed by "discounts/". Each JSON array is deserialized straight from the response stream with
' the shared serializer. On any failure, both methods log the exception and return an empty list
' rather than Nothing.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Partial Public Class Repository

    Public Async Function Discounts() As Task(Of IEnumerable(Of Discount))
        Try
            Dim response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "discounts/Discounts")
            ' A non-success status throws here and lands in the Catch below.
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streemReader As New StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(streemReader)

                        Return Me.serializer.Deserialize(Of IEnumerable(Of Discount))(jsonTextReader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            ' Unlike GetDeliveryAppRegistrations, a failure yields an empty list, so an error and
            ' a server with no discounts look the same to the caller.
            Return New List(Of Discount)
        End Try

    End Function

    Public Async Function DiscountAssignments() As Task(Of IEnumerable(Of DiscountAssignment))
        Try
            Dim response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "discounts/DiscountAssignments")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streemReader As New StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(streemReader)

                        Return Me.serializer.Deserialize(Of IEnumerable(Of DiscountAssignment))(jsonTextReader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            ' Same fallback as Discounts: after logging, an empty list is returned.
            Return New List(Of DiscountAssignment)
        End Try

    End Function

End Class
