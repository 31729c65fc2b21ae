' Calls the service's utilities endpoints to run SQL statements, fetch the language, keyboard map
' and image size lists, and resize the regular menu. Each method builds a URL from BaseAddress,
' sends a GET or POST through the shared HttpClient, throws on a non-success status, and reads the
' JSON body with the shared serializer into the declared type. Any exception is logged through
' WriteErrorLog and replaced by a default: 0 for counts, an empty list for the language and
' keyboard map lists, and Nothing for ImageSizeList. The two SQLExecute overloads share one path:
' one sends the statement in the query string, the other posts the statement and its parameters as
' JSON.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http

Partial Public Class Repository

    Public Async Function SQLExecute(sql As String) As Task(Of Integer)

        Try

            ' EscapeDataString keeps the statement as one query value, so a space becomes %20 and
            ' an & becomes %26 instead of starting a new parameter.
            Dim streamResponse = Await HttpClient.GetAsync(BaseAddress & "utilities/sqlexecute?sql=" & Uri.EscapeDataString(sql))

            ' A non-success status throws here, so a server error ends in the catch and returns 0,
            ' the same value as a statement that affected no rows.
            streamResponse.EnsureSuccessStatusCode()
            ' The nested Using blocks dispose the stream and both readers even when Return leaves
            ' early.
            Using responseStream = Await streamResponse.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(responseStream)
                    Using jsonRreader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jsonRreader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' The statement and its parameters (an object whose properties are the @ names) as the body of
    ''' a POST; the rows affected, or 0 on failure.
    ''' </summary>
    Public Async Function SQLExecute(sql As String, parameters As Object) As Task(Of Integer)

        Try

            ' The anonymous object serializes to {"sql":...,"parameters":...}, and the public
            ' properties of parameters become a nested object, so New With {.id = 5} sends
            ' "parameters":{"id":5}.
            Dim body As New StringContent(JsonConvert.SerializeObject(New With {.sql = sql, .parameters = parameters}), Text.Encoding.UTF8, "application/json")
            Dim streamResponse = Await HttpClient.PostAsync(BaseAddress & "utilities/sqlexecute", body)

            streamResponse.EnsureSuccessStatusCode()
            Using responseStream = Await streamResponse.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(responseStream)
                    Using jsonRreader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jsonRreader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    Public Async Function GetLanguageList() As Task(Of IEnumerable(Of Language))
        Try
            Dim streamResponse = Await HttpClient.GetAsync(BaseAddress & "utilities/languagelist")

            streamResponse.EnsureSuccessStatusCode()
            Using responseStream = Await streamResponse.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(responseStream)
                    Using jsonRreader = New JsonTextReader(reader)
                        ' A JSON null body yields Nothing here, not the empty list that the catch
                        ' returns.
                        Return serializer.Deserialize(Of IEnumerable(Of Language))(jsonRreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' The empty list lets callers enumerate the result without a null check.
            Return New List(Of Language)
        End Try
    End Function

    Public Async Function GetKeyboardMapList() As Task(Of IEnumerable(Of KeyboardMap))
        Try
            Dim streamResponse = Await HttpClient.GetAsync(BaseAddress & "utilities/keyboardmap")

            streamResponse.EnsureSuccessStatusCode()
            Using responseStream = Await streamResponse.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(responseStream)
                    Using jsonRreader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of KeyboardMap))(jsonRreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return New List(Of KeyboardMap)
        End Try
    End Function

    Public Async Function ImageSizeList(itemType As Enums.eItemTypeId) As Task(Of IEnumerable(Of DescriptionStringValuePair))
        Try
            Dim queryString As String = "itemType=" & itemType
            Dim streamResponse = Await HttpClient.GetAsync(BaseAddress & "utilities/imagesizelist?" & queryString)

            streamResponse.EnsureSuccessStatusCode()
            Using responseStream = Await streamResponse.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(responseStream)
                    Using jsonRreader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of DescriptionStringValuePair))(jsonRreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' Unlike the other list calls in this file, a failure returns Nothing, so callers must
            ' check before enumerating.
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' When targetWidth is omitted it is sent as 200, and the integer returned is the server's
    ''' reply, or 0 if the call fails.
    ''' </summary>
    Public Async Function ResizeRegularMenu(Optional targetWidth As Integer = 200) As Task(Of Integer)
        Try
            Dim queryString As String = "targetWidth=" & targetWidth

            Dim streamResponse = Await HttpClient.GetAsync(BaseAddress & "utilities/resizeregularmenu?" &
                                                        queryString)

            streamResponse.EnsureSuccessStatusCode()
            Using responseStream = Await streamResponse.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(responseStream)
                    Using jsonRreader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jsonRreader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
