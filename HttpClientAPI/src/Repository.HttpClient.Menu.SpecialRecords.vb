' Wraps several menu and bar-tab endpoints of a web service as asynchronous calls on the shared
' Repository. Each call builds a URL from BaseAddress, sends one request through the shared
' HttpClient and streams the JSON reply into the shared serializer. Reads send GET with the id in
' the query string, while saves POST the object as a UTF-8 JSON body and read back an integer.
' Every method catches any exception, hands it to ErrorLog and returns Nothing or 0 instead of
' throwing, so callers must test the result.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http
Imports System.Text

Partial Public Class Repository

#Region "--- PlainMenus ---"

#Region "---Read---"

#End Region

#End Region

#Region "--- BarMenus ---"

#Region "---Read---"
    ''' <summary>
    ''' With specialPriceId 5, the URL is BaseAddress + "menu/" + the GetAsyncMethodName result +
    ''' "?specialPriceId=5". Plain concatenation relies on BaseAddress ending in a separator.
    ''' </summary>
    Public Async Function GetRegularMenuSpecial(specialPriceId As Integer) As Task(Of RegularMenuSpecial)
        Try
            Dim queryParameters As String = $"specialPriceId={specialPriceId}"
            Dim url As String = $"{BaseAddress}menu/{GetAsyncMethodName(NameOf(GetRegularMenuSpecial))}?{queryParameters}"

            Dim resp = Await HttpClient.GetAsync(url)

            ' A non-success status throws here, so the body is never parsed and the Catch returns
            ' Nothing, the same value a caller sees for any other failure.
            resp.EnsureSuccessStatusCode()
            Using stream = Await resp.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using json As New JsonTextReader(reader)
                        ' Returning inside the nested Using blocks still disposes the JSON reader,
                        ' the StreamReader and the stream, in reverse order.
                        Return serializer.Deserialize(Of RegularMenuSpecial)(json)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same request and error path as GetRegularMenuSpecial, differing only in the method name in
    ''' the path and the type read back.
    ''' </summary>
    Public Async Function GetBarMenuSpecial(specialPriceId As Integer) As Task(Of BarMenuSpecial)
        Try
            Dim queryParameters As String = $"specialPriceId={specialPriceId}"
            Dim url As String = $"{BaseAddress}menu/{GetAsyncMethodName(NameOf(GetBarMenuSpecial))}?{queryParameters}"

            Dim resp = Await HttpClient.GetAsync(url)

            resp.EnsureSuccessStatusCode()
            Using stream = Await resp.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using json As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of BarMenuSpecial)(json)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
#End Region

#Region "---Create, Update/---"
    Public Async Function SaveBarMenuSpecial(barMenuSpecial As BarMenuSpecial) As Task(Of Integer)
        Try
            ' The body is written with JsonConvert defaults while the reply is read with the
            ' shared serializer, so settings on that serializer do not shape what is sent.
            Dim body As String = JsonConvert.SerializeObject(barMenuSpecial)
            Dim requestContent As New StringContent(body, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync($"{BaseAddress}menu/{GetAsyncMethodName(NameOf(SaveBarMenuSpecial))}", requestContent)

            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using json As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(json)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failure yields 0, which a caller cannot tell apart from a reply that was itself 0.
            Return 0
        End Try
    End Function
#End Region

#End Region

#Region "--- Optionals ---"
#Region "---Create, Update, Delete---"
#End Region

#End Region

#Region "--- Modifiers ---"

#Region "---Create, Update, Delete---"
    Public Async Function InsertModifierAndReturnId(modifier As _Optional) As Task(Of Integer)
        Try
            Dim body As String = JsonConvert.SerializeObject(modifier)
            Dim requestContent As New StringContent(body, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync($"{BaseAddress}menu/{GetAsyncMethodName(NameOf(InsertModifierAndReturnId))}", requestContent)

            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using json As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(json)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

#End Region

#End Region

#Region "--- BarTabs ---"
    Public Async Function GetBarTabLimit(barTabId As Integer) As Task(Of Double)
        Try
            Dim queryParameters As String = $"barTabId={barTabId}"
            ' Unlike the menu calls, the path is fixed text. For barTabId 12 it is BaseAddress +
            ' "bartabs/GetBarTabLimit?barTabId=12".
            Dim url As String = $"{BaseAddress}bartabs/GetBarTabLimit?{queryParameters}"

            Dim resp = Await HttpClient.GetAsync(url)

            resp.EnsureSuccessStatusCode()
            Using stream = Await resp.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using json As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Double)(json)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Zero on failure is indistinguishable from a tab whose limit really is zero.
            Return 0
        End Try
    End Function
#End Region
End Class
