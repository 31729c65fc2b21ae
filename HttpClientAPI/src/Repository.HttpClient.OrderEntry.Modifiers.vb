' Fetches modifier groups, modifiers, modifier levels and order types from the order-entry
' endpoints under BaseAddress, each with one HTTP GET. Every method shares the same path: a
' non-success status throws, the body is streamed straight into the shared serializer, and any
' exception is logged and swapped for an empty list or a new OrderType. Callers therefore never
' see an exception from these calls, and a failure looks like an empty result.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository
    Public Async Function ModifierGroups() As Task(Of IEnumerable(Of OptionalGroup))
        Try
            ' BaseAddress is joined directly to "orderentry/", so it needs a trailing slash for
            ' the path to be well formed.
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}orderentry/ModifierGroups")
            ' Throws on any non-2xx status, so an error body is never deserialized and the Catch
            ' below returns the empty fallback.
            response.EnsureSuccessStatusCode()
            ' The reader chain lets the serializer read from the stream without buffering the
            ' whole body as a string; the Usings dispose it after Deserialize returns.
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jsonReader = New Newtonsoft.Json.JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of OptionalGroup))(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The error is logged here and not rethrown.
            Call ErrorLog.WriteErrorLog(ex)
            ' The empty list stands in for failure, so callers can enumerate the result without a
            ' null check.
            Return New List(Of OptionalGroup)
        End Try
    End Function

    Public Async Function Modifiers() As Task(Of IEnumerable(Of _Optional))
        Try
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}orderentry/Modifiers")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jsonReader = New Newtonsoft.Json.JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of _Optional))(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return New List(Of _Optional)
        End Try
    End Function

    Public Async Function ModifierLevels() As Task(Of IEnumerable(Of OptionalLevel))
        Try
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}orderentry/ModifierLevels")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jsonReader = New Newtonsoft.Json.JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of OptionalLevel))(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return New List(Of OptionalLevel)
        End Try
    End Function

    Public Async Function OrderTypesList(Optional isCallCenter As Boolean = False) As Task(Of IEnumerable(Of OrderType))
        Try
            ' Boolean interpolates as "True" or "False", so OrderTypesList(True) requests
            ' "orderentry/OrderTypesList?isCallCenter=True".
            Dim parameters = $"isCallCenter={isCallCenter}"
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}orderentry/OrderTypesList?{parameters}")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jsonReader = New Newtonsoft.Json.JsonTextReader(reader)
                        Return Serializer.Deserialize(Of IEnumerable(Of OrderType))(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return New List(Of OrderType)
        End Try
    End Function

    Public Async Function GetOrderType(orderTypeId As Integer) As Task(Of OrderType)
        Try
            ' For example, GetOrderType(5) requests "orderentry/GetOrderType?orderTypeId=5".
            Dim parameters = $"orderTypeId={orderTypeId}"
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}orderentry/GetOrderType?{parameters}")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jsonReader = New Newtonsoft.Json.JsonTextReader(reader)
                        Return Serializer.Deserialize(Of OrderType)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            ' A freshly constructed OrderType comes back on failure, not Nothing, so callers
            ' cannot use a null check to detect the error.
            Return New OrderType
        End Try
    End Function

End Class
