' Fetches menu data, time-sheet entry IDs and an order-ID range from the server over HTTP GET and
' turns each JSON reply into typed objects. Every method builds its URL from BaseAddress plus a
' route and a query string. It rejects non-success replies through EnsureSuccessStatusCode, then
' streams the body through a JsonTextReader into the shared serializer. Most methods catch any
' failure, log it and return an empty list or Nothing, so callers get a value instead of an
' exception.
Imports System.Net.Http
Imports Newtonsoft.Json
Imports LormeTia
Imports System.IO

Partial Public Class Repository

    Public Async Function RegularMenu(forceAlphabeticalSort As Boolean, Optional isApp As Boolean = False) As Task(Of IEnumerable(Of RegularMenu))
        Try

            ' Booleans concatenated into the query become "True" or "False".
            Dim param As String = "forceAlphabeticalSort=" & forceAlphabeticalSort
            param &= "&isApp=" & isApp
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/RegularMenu?" & param)
            ' Throws on a non-2xx status, which sends control to the Catch block below.
            response.EnsureSuccessStatusCode()
            Using responseStream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(responseStream)
                    Using reader = New JsonTextReader(streamReader)
                        ' Deserializing straight from the stream avoids building the whole body as
                        ' one string; the nested Using blocks still dispose reader, stream reader
                        ' and stream when this Return leaves them.
                        Return Me.serializer.Deserialize(Of IEnumerable(Of RegularMenu))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' An empty list on failure lets callers enumerate the result without a null check.
            Return New List(Of RegularMenu)
        End Try
    End Function
    Public Async Function MenuCategories(Optional includeAll As Boolean = False, Optional isApp As Boolean = False) As Task(Of IEnumerable(Of MenuCategory))
        Try

            Dim param As String = "includeAll=" & includeAll
            param &= "&isApp=" & isApp
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/MenuCategories?" & param)
            response.EnsureSuccessStatusCode()
            Using responseStream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(responseStream)
                    Using reader = New JsonTextReader(streamReader)
                        Return Me.serializer.Deserialize(Of IEnumerable(Of MenuCategory))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' As in RegularMenu, a failed call gives an empty list rather than Nothing.
            Return New List(Of MenuCategory)
        End Try
    End Function
    ''' <summary>
    ''' Unlike its neighbours this method has no Try block, so HTTP, status and JSON errors reach
    ''' the caller unlogged.
    ''' </summary>
    Public Async Function SevenShiftsUnsentTimeSheetEntries(startDate As Date, endDate As Date, maxCount As Integer) As Task(Of IEnumerable(Of Integer))
        ' Dates are turned into text by Visual Basic's default conversion, so their format follows
        ' the current culture.
        Dim param As String = "startDate=" & startDate
        param &= "&endDate=" & endDate
        param &= "&maxCount=" & maxCount
        ' The route segment after "sevenshifts/" comes from GetAsyncMethodName rather than a
        ' literal.
        Dim response = Await HttpClient.GetAsync(BaseAddress & "sevenshifts/" & GetAsyncMethodName() & "?" & param)
        response.EnsureSuccessStatusCode()
        Using responseStream = Await response.Content.ReadAsStreamAsync()
            Using streamReader = New StreamReader(responseStream)
                Using reader = New JsonTextReader(streamReader)
                    Return Me.serializer.Deserialize(Of IEnumerable(Of Integer))(reader)
                End Using
            End Using
        End Using
    End Function
    Public Async Function CogsWellMinMaxOrderIds() As Task(Of IntegerMinMaxValuePair)
        Try

            Dim response = Await HttpClient.GetAsync(BaseAddress & "cogswell/" & GetAsyncMethodName())
            response.EnsureSuccessStatusCode()
            Using responseStream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(responseStream)
                    Using reader = New JsonTextReader(streamReader)
                        Return Me.serializer.Deserialize(Of IntegerMinMaxValuePair)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Failure yields Nothing, not an empty pair, so callers must check for Nothing before
            ' reading the result.
            Return Nothing
        End Try
    End Function

    Public Async Function ModifierMap() As Task(Of IEnumerable(Of MenuOptionalAssignment))
        Try

            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/ModifierMap")
            response.EnsureSuccessStatusCode()
            Using responseStream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(responseStream)
                    Using reader = New JsonTextReader(streamReader)
                        Return Me.serializer.Deserialize(Of IEnumerable(Of MenuOptionalAssignment))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' An empty list on failure, matching the other list-returning methods.
            Return New List(Of MenuOptionalAssignment)
        End Try
    End Function
End Class
