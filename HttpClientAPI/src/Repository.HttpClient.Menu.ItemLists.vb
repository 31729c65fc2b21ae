' Fetches menu data from the web service with HTTP GET and turns the JSON body into typed
' collections. Each method builds a URL from BaseAddress plus a route, and EnsureSuccessStatusCode
' throws on a non-success status. The body is then streamed through a StreamReader and a
' JsonTextReader into the shared serializer, so it is never read into one string first. Any
' exception is written to ErrorLog and swallowed, so callers never see a throw and get a fallback
' value instead.
Imports System.IO
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function GetBarRecipies() As Task(Of IEnumerable(Of BarRecipe))

        Try
            ' This route is a fixed literal, while the menu-list methods take their route segment
            ' from GetAsyncMethodName.
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/barrecipes")


            ' Returns content of HTTP response as stream asynchronously.
            Using responseStream = Await response.EnsureSuccessStatusCode().Content.ReadAsStreamAsync()
                ' Create StreaReader from stream
                Using streamReader = New StreamReader(responseStream)
                    ' Create Json from reader
                    Using reader = New JsonTextReader(streamReader)
                        ' Deserialize Json to object
                        Return serializer.Deserialize(Of IEnumerable(Of BarRecipe))(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' This returns Nothing, unlike the other methods here, which return an empty list, so
            ' callers of this method must check for null.
            Return Nothing

        End Try
    End Function

    Public Async Function GetModifierMap() As Task(Of IEnumerable(Of MenuOptionalAssignment))

        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/modifiermap")

            ' Returns content of HTTP response as stream asynchronously.
            Using responseStream = Await response.EnsureSuccessStatusCode().Content.ReadAsStreamAsync()
                ' Create StreaReader from stream
                Using streamReader = New StreamReader(responseStream)
                    ' Create Json from reader
                    Using reader = New JsonTextReader(streamReader)
                        ' Deserialize Json to object
                        Return serializer.Deserialize(Of IEnumerable(Of MenuOptionalAssignment))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list lets callers enumerate without a null check, but a failed request then
            ' looks the same as an empty modifier map.
            Return New List(Of MenuOptionalAssignment)()

        End Try
    End Function

    Public Async Function RegularMenuItemsList(Optional ByVal skipBuiltInImages As Boolean = False, Optional ByVal isBackOffice As Boolean = False) As Task(Of IEnumerable(Of RegularMenu))

        Try
            ' Concatenating a Boolean gives "True" or "False", so the defaults build
            ' "skipBuiltInImages=False&isBackOffice=False".
            Dim param As String = "skipBuiltInImages=" & skipBuiltInImages
            param = param & "&isBackOffice=" & isBackOffice
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName() & "?" & param)

            ' Returns content of HTTP response as stream asynchronously.
            Using responseStream = Await response.EnsureSuccessStatusCode().Content.ReadAsStreamAsync()
                ' Create StreaReader from stream
                Using streamReader = New StreamReader(responseStream)
                    ' Create Json from reader
                    Using reader = New JsonTextReader(streamReader)
                        ' Deserialize Json to object
                        Return serializer.Deserialize(Of IEnumerable(Of RegularMenu))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of RegularMenu)()

        End Try
    End Function

    ''' <summary>
    ''' The parameter order is the reverse of RegularMenuItemsList, so positional callers must pass
    ''' isBackOffice first here.
    ''' </summary>
    Public Async Function BarMenuItemsList(Optional ByVal isBackOffice As Boolean = False, Optional ByVal skipBuiltInImages As Boolean = False) As Task(Of IEnumerable(Of BarMenu))

        Try
            ' The query keys come in a different order than in RegularMenuItemsList, but both are
            ' named, so the order inside the query string does not change which value each key
            ' gets.
            Dim param As String = "isBackOffice=" & isBackOffice
            param = param & "&skipBuiltInImages=" & skipBuiltInImages
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName() & "?" & param)

            ' Returns content of HTTP response as stream asynchronously.
            Using responseStream = Await response.EnsureSuccessStatusCode().Content.ReadAsStreamAsync()
                ' Create StreaReader from stream
                Using streamReader = New StreamReader(responseStream)
                    ' Create Json from reader
                    Using reader = New JsonTextReader(streamReader)
                        ' Deserialize Json to object
                        Return serializer.Deserialize(Of IEnumerable(Of BarMenu))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' As with the other list methods, the empty list hides the failure from callers, and
            ' only ErrorLog records it.
            Return New List(Of BarMenu)()

        End Try
    End Function


End Class
