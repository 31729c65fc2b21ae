' Asks the service to resize stored images of four kinds to a target width and returns the integer
' it sends back. Each method sends the same GET to a utilities/ path with a targetWidth query
' value, which defaults to 200. They share the HttpClient, BaseAddress and serializer and read the
' JSON body as an Integer. Every failure, including a non-success status, is logged and yields 0.
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' Calls utilities/resizeregularmenumodifiers; with no argument the URL ends in
    ''' ?targetWidth=200.
    ''' </summary>
    Public Async Function ResizeRegularMenuModifiers(Optional targetWidth As Integer = 200) As Task(Of Integer)
        Try
            ' An Integer renders with no characters that need URL encoding, so plain concatenation
            ' is enough; 350 gives "targetWidth=350".
            Dim responseString = "targetWidth=" & targetWidth

            Dim response As System.Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/resizeregularmenumodifiers?" & responseString)

            ' A non-2xx status throws here, so the catch returns 0 instead of this method parsing
            ' an error body.
            response.EnsureSuccessStatusCode()

            Using responseStream As System.IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using textReader As New System.IO.StreamReader(responseStream)
                    Using reader As New JsonTextReader(textReader)
                        ' The body must be a bare JSON number such as 12; a non-numeric body
                        ' throws and also falls through to the 0 result.
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' 0 is returned for every caught exception, so a caller sees the same value for a
            ' failed call as for a server reply of 0.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Same request pattern as above, sent to utilities/resizebarmenu.
    ''' </summary>
    Public Async Function ResizeBarMenu(Optional targetWidth As Integer = 200) As Task(Of Integer)
        Try
            Dim responseString = "targetWidth=" & targetWidth

            Dim response As System.Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/resizebarmenu?" & responseString)

            response.EnsureSuccessStatusCode()

            Using responseStream As System.IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using textReader As New System.IO.StreamReader(responseStream)
                    Using reader As New JsonTextReader(textReader)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Same pattern, sent to utilities/resizewebimages; targetWidth 640 requests
    ''' utilities/resizewebimages?targetWidth=640.
    ''' </summary>
    Public Async Function ResizeWebImages(Optional targetWidth As Integer = 200) As Task(Of Integer)
        Try
            Dim responseString = "targetWidth=" & targetWidth

            Dim response As System.Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/resizewebimages?" & responseString)

            response.EnsureSuccessStatusCode()

            Using responseStream As System.IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using textReader As New System.IO.StreamReader(responseStream)
                    Using reader As New JsonTextReader(textReader)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Same pattern, sent to utilities/resizemenucategories, logging and returning 0 on any
    ''' failure.
    ''' </summary>
    Public Async Function ResizeMenuCategories(Optional targetWidth As Integer = 200) As Task(Of Integer)
        Try
            Dim responseString = "targetWidth=" & targetWidth

            Dim response As System.Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/resizemenucategories?" & responseString)

            response.EnsureSuccessStatusCode()

            Using responseStream As System.IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using textReader As New System.IO.StreamReader(responseStream)
                    Using reader As New JsonTextReader(textReader)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function


End Class
