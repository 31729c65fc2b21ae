' Reads and writes location settings through a web API. Each call builds a URL from the shared
' BaseAddress, sends it on the shared HttpClient and deserializes the JSON reply with the shared
' serializer. Every method follows the same path: send the request, reject a non-success status,
' stream the body through a JsonTextReader and return the parsed value. Any failure is written to
' ErrorLog and swallowed, so callers get an empty list or False instead of an exception. Boolean
' and numeric saves pass their data in a GET query string, while string saves POST a JSON body.
Imports LormeTia
Imports SettingsHelpers
Imports System.Net.Http
Imports PosExtensionsStandard
Imports Microsoft.VisualBasic.FileIO
Imports Newtonsoft.Json

Partial Public Class Repository

    Public Async Function GetTimeSettings() As Task(Of IEnumerable(Of LocationSettingsTime))
        Try
            Dim Response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/TimeSettings")
            ' A non-success status throws here, so it reaches the catch and produces the same
            ' fallback as a network or JSON error.
            Response.EnsureSuccessStatusCode()
            Using Stream As IO.Stream = Await Response.Content.ReadAsStreamAsync
                Using reader As IO.StreamReader = New IO.StreamReader(Stream)
                    Using jsreader As JsonTextReader = New JsonTextReader(reader)
                        ' The body is parsed straight from the stream without first being read
                        ' into a string, and a reply of JSON null gives Nothing rather than the
                        ' empty list of the catch branch.
                        Return serializer.Deserialize(Of IEnumerable(Of LocationSettingsTime))(jsreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of LocationSettingsTime)
        End Try
    End Function

    Public Async Function LocationSettingsTypes() As Task(Of IEnumerable(Of LocationSettingsType))
        Try
            Dim Response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/LocationSettingsTypes")
            Response.EnsureSuccessStatusCode()
            Using Stream As IO.Stream = Await Response.Content.ReadAsStreamAsync
                Using reader As IO.StreamReader = New IO.StreamReader(Stream)
                    Using jsreader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of LocationSettingsType))(jsreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Callers cannot tell a failed request from a server that returned no entries, since
            ' both give an empty list.
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of LocationSettingsType)
        End Try
    End Function

    Public Async Function SaveBoolean(settingName As String, settingValue As Boolean) As Task(Of Boolean)
        Try
            Dim properties As String = "settingName=" & settingName
            ' Concatenating a Boolean yields True or False, so saving flag Foo as true requests
            ' settings/saveboolean?settingName=Foo&SettingValue=True.
            properties &= "&SettingValue=" & settingValue
            Dim Response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/saveboolean?" & properties)
            Response.EnsureSuccessStatusCode()
            Using Stream As IO.Stream = Await Response.Content.ReadAsStreamAsync
                Using reader As IO.StreamReader = New IO.StreamReader(Stream)
                    Using jsreader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' False here also covers a server that answered false, so the result alone does not
            ' show whether the request failed.
            Return False
        End Try
    End Function

    Public Async Function SaveString(settingName As String, settingValue As String) As Task(Of Boolean)
        Try
            ' The setting name travels in Description and the value in Value of a JSON object that
            ' is sent as the POST body.
            Dim json As String = JsonConvert.SerializeObject(New DescriptionStringValuePair With {.Description = settingName, .Value = settingValue})
            Dim content As New StringContent(json, Text.Encoding.UTF8, "application/json")
            ' The route segment comes from GetAsyncMethodName rather than from a fixed string as
            ' in the other methods.
            Dim Response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "settings/" & GetAsyncMethodName("SaveString"), content)
            Response.EnsureSuccessStatusCode()
            Using Stream As IO.Stream = Await Response.Content.ReadAsStreamAsync
                Using reader As IO.StreamReader = New IO.StreamReader(Stream)
                    Using jsreader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same contract as SaveBoolean. The Double becomes query text in invariant-culture form.
    ''' </summary>
    Public Async Function SaveNumeric(settingName As String, settingValue As Double) As Task(Of Boolean)
        Try
            Dim properties As String = "settingName=" & settingName
            ' Under a culture that uses a decimal comma, the default ToString would turn 2.5 into
            ' 2,5, but the invariant culture keeps it as 2.5.
            properties &= "&SettingValue=" & settingValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Dim Response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/savenumeric?" & properties)
            Response.EnsureSuccessStatusCode()
            Using Stream As IO.Stream = Await Response.Content.ReadAsStreamAsync
                Using reader As IO.StreamReader = New IO.StreamReader(Stream)
                    Using jsreader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
