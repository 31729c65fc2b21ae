' Sends menu modifier data to a web API and reads back JSON results. Every method builds a URL
' from BaseAddress, the "menu/" segment and the value GetAsyncMethodName returns for the method's
' own name. Each one either posts an object serialized to JSON or sends a GET with a query string.
' It then reads the reply body as a stream and deserializes it with the shared serializer. Any
' exception is logged under the method's name and turned into a default result, so no method ever
' throws to its caller.
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers.ErrorLog

Partial Public Class Repository


    ''' <summary>
    ''' Posts the level as a JSON body and returns the integer the server sends back.
    ''' </summary>
    Public Async Function UpdateModifierLevel(ByVal modifierLevel As OptionalLevel) As Task(Of Integer)
        Try
            Dim jsonString = JsonConvert.SerializeObject(modifierLevel)
            Dim content = New StringContent(jsonString, System.Text.Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "menu/" & GetAsyncMethodName("UpdateModifierLevel"), content)
            ' A non-success status throws here, so the Catch handles HTTP errors the same way as
            ' network or parse failures.
            response.EnsureSuccessStatusCode()
            ' The reply is deserialized straight from the stream rather than read into a string
            ' first. The nested Using blocks close the reader chain even though Return happens
            ' inside them.
            Using streamToReadFrom = Await response.Content.ReadAsStreamAsync
                Using sr As IO.StreamReader = New IO.StreamReader(streamToReadFrom)
                    Using jsonTextReader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "UpdateModifierLevel")
            ' Callers get 0 both when the call fails and when the server really answers 0.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' A GET with no query string; the reply body is parsed as a single integer.
    ''' </summary>
    Public Async Function GetFirstOptionalGroupId() As Task(Of Integer)
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName("GetFirstOptionalGroupId"))
            response.EnsureSuccessStatusCode()
            Using streamToReadFrom = Await response.Content.ReadAsStreamAsync
                Using sr As IO.StreamReader = New IO.StreamReader(streamToReadFrom)
                    Using jsonTextReader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "GetFirstOptionalGroupId")
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' The two flags are sent as query parameters. The element type of the returned sequence
    ''' depends on the server's JSON matching BarOptional.
    ''' </summary>
    Public Async Function BarModifiersList(Optional ByVal skipImages As Boolean = False, Optional ByVal isBackOffice As Boolean = False) As Task(Of IEnumerable(Of BarOptional))
        Try
            ' VB turns a Boolean into "True" or "False" when concatenated. For example,
            ' skipImages=True and isBackOffice=False give "skipImages=True&isBackOffice=False".
            Dim paramString = "skipImages=" & skipImages
            paramString &= "&isBackOffice=" & isBackOffice

            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName("BarModifiersList") & "?" & paramString)
            response.EnsureSuccessStatusCode()
            Using streamToReadFrom = Await response.Content.ReadAsStreamAsync
                Using sr As IO.StreamReader = New IO.StreamReader(streamToReadFrom)
                    Using jsonTextReader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of BarOptional))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "BarModifiersList")
            ' On failure the caller gets an empty list, not Nothing, so it can enumerate the
            ' result without a null check.
            Return New List(Of BarOptional)
        End Try
    End Function
    ''' <summary>
    ''' Follows the same request and parse path as BarModifiersList, but deserializes BarPrep items.
    ''' </summary>
    Public Async Function BarPrepList(Optional ByVal skipImages As Boolean = False, Optional ByVal isBackOffice As Boolean = False) As Task(Of IEnumerable(Of BarPrep))
        Try
            Dim paramString = "skipImages=" & skipImages
            paramString &= "&isBackOffice=" & isBackOffice

            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName("BarPrepList") & "?" & paramString)
            response.EnsureSuccessStatusCode()
            Using streamToReadFrom = Await response.Content.ReadAsStreamAsync
                Using sr As IO.StreamReader = New IO.StreamReader(streamToReadFrom)
                    Using jsonTextReader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of BarPrep))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "BarPrepList")
            Return New List(Of BarPrep)
        End Try
    End Function
    ''' <summary>
    ''' Serializes the whole BarOptional as the JSON body and returns the server's integer reply.
    ''' </summary>
    Public Async Function SaveBarModifier(ByVal barModifier As BarOptional) As Task(Of Integer)
        Try
            Dim jsonString = JsonConvert.SerializeObject(barModifier)
            Dim content = New StringContent(jsonString, System.Text.Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "menu/" & GetAsyncMethodName("SaveBarModifier"), content)
            response.EnsureSuccessStatusCode()
            Using streamToReadFrom = Await response.Content.ReadAsStreamAsync
                Using sr As IO.StreamReader = New IO.StreamReader(streamToReadFrom)
                    Using jsonTextReader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "SaveBarModifier")
            ' As in the other methods, a logged failure returns 0, the same value the server could
            ' send back.
            Return 0
        End Try
    End Function

End Class
