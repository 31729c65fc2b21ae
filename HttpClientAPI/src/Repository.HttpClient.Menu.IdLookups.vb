' Looks up menu values on a remote service by their ids, one HTTP GET per call to a route under
' "menu/" on the repository's BaseAddress. Each method formats its ids into a query string, turns
' its own name into the route segment through GetAsyncMethodName, and reads the body as JSON with
' the shared serializer. A failed status, network error or JSON error is logged and replaced by a
' fixed fallback value, so no method lets an exception reach its caller.
Imports Welsanex.PosExtensions
Imports System.IO
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' Returns the category id the server gives for a regular menu item, or 0 after any failure, so
    ''' a caller cannot tell a failed call from an id of 0.
    ''' </summary>
    Public Async Function MenuCategoryIdFromRegularMenuItemId(regularItemId As Integer) As Task(Of Integer)
        Try
            Const methodBaseName As String = "MenuCategoryIdFromRegularMenuItemId"
            Dim queryString As String = String.Format("regularItemId={0}", regularItemId)

            ' For regularItemId 42 the request is BaseAddress & "menu/" & the route from
            ' GetAsyncMethodName & "?regularItemId=42". Ids are integers, so the query needs no
            ' escaping.
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(Me.BaseAddress & "menu/" & GetAsyncMethodName(methodBaseName) & "?" & queryString)
            ' A non-success status throws here, which skips reading the body and goes to the Catch
            ' block.
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As StreamReader = New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        ' Returning from inside the Using blocks still disposes the reader, the
                        ' StreamReader and the stream, in that order.
                        Dim results = serializer.Deserialize(Of Integer)(reader)
                        Return results
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Logging is the only trace of the failure, because execution falls through to the
            ' fallback return below.
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Sends the same query as MenuCategoryNameFromMenuCategoryId, but to a route built from a
    ''' different method name. On failure it returns the literal "error" instead of a name.
    ''' </summary>
    Public Async Function MenuCategoryNameFromId(menuCategoryId As Integer) As Task(Of String)
        Try
            Const methodBaseName As String = "MenuCategoryNameFromId"
            Dim queryString As String = String.Format("menuCategoryId={0}", menuCategoryId)

            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(Me.BaseAddress & "menu/" & GetAsyncMethodName(methodBaseName) & "?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As StreamReader = New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        Dim results = serializer.Deserialize(Of String)(reader)
                        Return results
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return "error"
    End Function

    ''' <summary>
    ''' Sends two parameters. For barItemId 5 and upchargeId 3 the query becomes
    ''' "barItemId=5&amp;upchargeId=3".
    ''' </summary>
    Public Async Function BarUpchargeEnabledFromBarMenuItemId(barItemId As Integer, upchargeId As Integer) As Task(Of Boolean)
        Try
            Const methodBaseName As String = "BarUpchargeEnabledFromBarMenuItemId"
            Dim queryString As String = String.Format("barItemId={0}", barItemId)
            queryString &= String.Format("&upchargeId={0}", upchargeId)
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(Me.BaseAddress & "menu/" & GetAsyncMethodName(methodBaseName) & "?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As StreamReader = New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        Dim results = serializer.Deserialize(Of Boolean)(reader)
                        Return results
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        ' A failed call gives False, the same result as an upcharge the server reports as
        ' disabled.
        Return False
    End Function

    ''' <summary>
    ''' Takes the same pair of ids as BarUpchargeEnabledFromBarMenuItemId and builds the same query,
    ''' but reads a JSON string instead of a boolean.
    ''' </summary>
    Public Async Function BarUpchargeNameFromBarMenuItemId(barItemId As Integer, upchargeId As Integer) As Task(Of String)
        Try
            Const methodBaseName As String = "BarUpchargeNameFromBarMenuItemId"
            Dim queryString As String = String.Format("barItemId={0}", barItemId)
            queryString &= String.Format("&upchargeId={0}", upchargeId)
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(Me.BaseAddress & "menu/" & GetAsyncMethodName(methodBaseName) & "?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As StreamReader = New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        Dim results = serializer.Deserialize(Of String)(reader)
                        Return results
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return "error"
    End Function

    ''' <summary>
    ''' Shares its parameter name and query with MenuCategoryNameFromId, but the route segment comes
    ''' from this method's own base name.
    ''' </summary>
    Public Async Function MenuCategoryNameFromMenuCategoryId(menuCategoryId As Integer) As Task(Of String)
        Try
            Const methodBaseName As String = "MenuCategoryNameFromMenuCategoryId"
            Dim queryString As String = String.Format("menuCategoryId={0}", menuCategoryId)

            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(Me.BaseAddress & "menu/" & GetAsyncMethodName(methodBaseName) & "?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As StreamReader = New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        Dim results = serializer.Deserialize(Of String)(reader)
                        Return results
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        ' Callers that compare names should expect the word "error" as a possible result after a
        ' failure.
        Return "error"
    End Function

End Class
