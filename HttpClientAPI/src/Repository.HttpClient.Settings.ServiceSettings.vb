' Reads configuration values from an HTTP settings service, as part of the Repository class. Each
' method sends a GET request built from the shared BaseAddress and streams the JSON body through
' the shared serializer. A failed request, a non-success status or a bad body is logged through
' ErrorLog and replaced with a fallback value. The fallback is a new settings object for the two
' object getters, 0 for the integer lookups, and the caller's default for NumericSetting.
Imports System.Linq.Expressions
Imports System.Net.Http
Imports System.IO
Imports System.Threading.Tasks
Imports LormeTia
Imports Newtonsoft.Json
Imports System.Runtime.CompilerServices
Imports Welsanex.PosExtensions
Imports System.Collections.Concurrent
Imports System.Runtime.Serialization.Formatters.Binary
Imports Welsanex9.LormeTia

Partial Public Class Repository

    'Preparation Support Methods
    Public Async Function GetPrepPrinterSettings() As Task(Of PrepPrinterSettings)
        ' Both the Try and the Catch paths assign Result, so it is always set before the Return.
        Dim Result As PrepPrinterSettings
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/getprepprintersettings")
            ' EnsureSuccessStatusCode throws on any non-2xx status, which sends control to the
            ' Catch and its fallback instead of parsing an error body.
            response.EnsureSuccessStatusCode()
            ' The body is read as a stream, not as a string. The nested Using blocks dispose the
            ' JsonTextReader, the StreamReader and then the stream, in that order.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(stream)
                    Using reader As New JsonTextReader(streamReader)
                        Result = serializer.Deserialize(Of PrepPrinterSettings)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failed request gives callers a default-constructed PrepPrinterSettings rather than
            ' an exception.
            Result = New PrepPrinterSettings
        End Try
        Return Result
    End Function

    'Rewards Methods
    Public Async Function GetRewardsServiceSettings() As Task(Of RewardsServiceSettings)
        Dim Result As RewardsServiceSettings
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/rewardssettings")
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(stream)
                    Using reader As New JsonTextReader(streamReader)
                        Result = serializer.Deserialize(Of RewardsServiceSettings)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Works like the preparation-printer fallback: a new RewardsServiceSettings with its
            ' default field values.
            Result = New RewardsServiceSettings
        End Try
        Return Result
    End Function

    Public Async Function GetNumericID(settingKey As String) As Task(Of Integer)
        Dim Result As Integer
        Try
            Dim params As String = "settingKey=" & settingKey
            ' The route segment after "settings/" comes from GetAsyncMethodName(), not from a
            ' literal like the two methods above.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/" & GetAsyncMethodName() & "?" & params)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(stream)
                    Using reader As New JsonTextReader(streamReader)
                        ' The body must be a JSON number that fits in an Integer. Otherwise the
                        ' deserializer throws and the Catch runs.
                        Result = serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing assigned to an Integer is 0, so a failed lookup returns 0, the same value a
            ' stored 0 would give.
            Result = Nothing
        End Try
        Return Result
    End Function

    Public Async Function GetStringID(settingKey As String) As Task(Of Integer)
        Dim Result As Integer
        Try
            Dim params As String = "settingKey=" & settingKey
            ' Builds the same query string as GetNumericID, with the route segment again taken
            ' from GetAsyncMethodName().
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/" & GetAsyncMethodName() & "?" & params)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(stream)
                    Using reader As New JsonTextReader(streamReader)
                        ' The response is parsed as an Integer, as in GetNumericID.
                        Result = serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Result = Nothing
        End Try
        Return Result
    End Function

    Public Async Function NumericSetting(settingKey As String, Optional ByVal defaultValue As Double = 0) As Task(Of Double)
        Dim Result As Double
        Try
            ' With InvariantCulture, a default of 2.5 is sent as "2.5" even under cultures that
            ' would format it as "2,5".
            Dim params As String = "settingKey=" & settingKey
            ' defaultValue goes to the service. It is also what this method returns
            ' when the request fails.
            params &= "&defaultValue=" & defaultValue.ToString(Globalization.CultureInfo.InvariantCulture)
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/" & GetAsyncMethodName() & "?" & params)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(stream)
                    Using reader As New JsonTextReader(streamReader)
                        ' The body is parsed as a Double, so a JSON integer such as 3 is read as
                        ' 3.0.
                        Result = serializer.Deserialize(Of Double)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On any failure the caller's defaultValue is returned.
            Result = defaultValue
        End Try
        Return Result
    End Function

End Class
