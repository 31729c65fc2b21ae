' Calls the menu endpoints of an HTTP service under baseAddress and turns each JSON reply into
' menu objects. Every method follows one pattern: it sends the request on the shared httpClient,
' throws on a non-success status, then streams the body through the shared serializer without
' first reading it into a string. Any exception, whether from the network, the status check or
' parsing, is caught, passed to WriteErrorLog with the method's name, and replaced by a fallback
' value. Callers therefore never see an exception but must check the result, and the fallbacks
' differ: an empty list, False, or Nothing.
Imports System.IO
Imports System.Net.Http
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers.ErrorLog
Imports System.Text

Partial Public Class Repository


#Region "  Menu Items  "
    Public Async Function GetMenuItemQuantityLog() As Task(Of IEnumerable(Of MenuItemCounter))
        Try
            Dim response As Net.Http.HttpResponseMessage = Await httpClient.GetAsync($"{baseAddress}menu/{GetAsyncMethodName}")

            ' A non-2xx status throws here, so the catch turns server errors into the same
            ' empty-list fallback as network failures.
            response.EnsureSuccessStatusCode()
            Using fs As Stream = Await response.Content.ReadAsStreamAsync
                Using streamReader As New StreamReader(fs)
                    Using reader As New JsonTextReader(streamReader)
                        ' The Using blocks dispose the JSON reader, the stream reader and the
                        ' response stream in that order once the deserialized value is returned.
                        Return serializer.Deserialize(Of IEnumerable(Of MenuItemCounter))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "GetMenuItemQuantityLog")
            ' Callers get an empty list here rather than Nothing, unlike GetMenuItemCounters, so
            ' they can enumerate the result without a null check.
            Return New List(Of LormeTia.MenuItemCounter)
        End Try
    End Function


    Public Async Function UpdateComboDefinition(combo As Combo) As Task(Of Boolean)

        Try
            ' The combo is written with JsonConvert's default settings, not the shared serializer
            ' that reads the reply, so any settings on that serializer do not shape the request
            ' body.
            Dim deserializedString As String = Newtonsoft.Json.JsonConvert.SerializeObject(combo)
            Dim content As New StringContent(deserializedString, System.Text.Encoding.UTF8, "application/json")
            Dim response As Net.Http.HttpResponseMessage =
                Await httpClient.PostAsync($"{baseAddress}menu/{GetAsyncMethodName}", content)
            response.EnsureSuccessStatusCode()
            Using fs As Stream =
                Await response.Content.ReadAsStreamAsync

                Using streamReader As New StreamReader(fs)
                    Using reader As New JsonTextReader(streamReader)
                        ' The reply body is read as a single JSON Boolean, which is the server's
                        ' answer to the update.
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "UpdateComboDefinition")
            ' False stands both for a server reply of false and for any failure, so callers cannot
            ' tell them apart without the error log.
            Return False
        End Try

    End Function

    Public Async Function GetMenuItemCounters() As Task(Of IEnumerable(Of MenuItemCounter))
        Try
            Dim response As Net.Http.HttpResponseMessage =
                Await httpClient.GetAsync($"{baseAddress}menu/getmenuitemquantitylog")

            response.EnsureSuccessStatusCode()
            Using fs As Stream =
                Await response.Content.ReadAsStreamAsync

                Using streamReader As New StreamReader(fs)
                    Using reader As New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of MenuItemCounter))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "GetMenuItemCounters")
            Return Nothing
        End Try

    End Function

    Public Async Function GetBarMenu(Optional isApp As Boolean = False) As Task(Of IEnumerable(Of BarMenu))
        Try
            ' The Boolean converts to its text form, so the default call requests
            ' menu/barmenu?isApp=False and passing True requests isApp=True.
            Dim appVersion As String = "isApp=" & isApp
            Dim response As Net.Http.HttpResponseMessage =
                Await httpClient.GetAsync($"{baseAddress}menu/barmenu?{appVersion}")

            response.EnsureSuccessStatusCode()
            Using fs As Stream =
                Await response.Content.ReadAsStreamAsync

                Using streamReader As New StreamReader(fs)
                    Using reader As New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of BarMenu))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "GetBarMenu")
            ' On failure callers get Nothing, so they must check for it before enumerating.
            Return Nothing
        End Try

    End Function

    Public Async Function GetBarModifiers() As Task(Of IEnumerable(Of BarOptional))
        Try
            Dim response As Net.Http.HttpResponseMessage =
                Await httpClient.GetAsync($"{baseAddress}menu/barmodifiers")

            response.EnsureSuccessStatusCode()
            Using fs As Stream =
                Await response.Content.ReadAsStreamAsync

                Using streamReader As New StreamReader(fs)
                    Using reader As New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of BarOptional))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "GetBarModifiers")
            ' As in GetBarMenu, a failure returns Nothing instead of an empty collection.
            Return Nothing
        End Try

    End Function

#End Region


End Class
