' Fetches the settings of one category from a web API, with one function per setting value type,
' and all four follow the same steps. Each builds a GET URL from BaseAddress, the "settings/"
' segment, the result of GetAsyncMethodName and a categoryId query string. It then checks the
' response status and streams the JSON body through the shared serializer into a typed collection.
' Any exception, including a failed status, is logged and turned into an empty list, so callers
' never see a fault but cannot tell a failure from an empty category.
Imports System.IO
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function StringSettingsByCategoryId(
             categoryId As Integer) As Task(Of IEnumerable(Of StringSettingEditorInfo))

        Try

            ' The integer is appended as text, so category 7 gives the query "categoryId=7".
            Dim parameters As String = "categoryId=" & categoryId
            Dim response As Net.Http.HttpResponseMessage =
                Await HttpClient.GetAsync(
                    BaseAddress & "settings/" & GetAsyncMethodName() & "?" & parameters)

            ' A non-success status throws here, and the Catch below turns that into an empty
            ' result.
            response.EnsureSuccessStatusCode()

            ' The JSON is read straight from the response stream rather than first loaded into a
            ' string, and Deserialize finishes before the Using block disposes the reader chain.
            Using _
                Stream = Await response.Content.ReadAsStreamAsync(),
                reader As New StreamReader(Stream),
                jsonReader As JsonTextReader = New JsonTextReader(reader)
                Return serializer.
                    Deserialize(Of IEnumerable(Of StringSettingEditorInfo))(jsonReader)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Returning an empty list rather than Nothing lets callers enumerate the result
            ' without a null check after a failure.
            Return New List(Of StringSettingEditorInfo)
        End Try


    End Function

    Public Async Function BooleanSettingsByCategoryId(
             categoryId As Integer) As Task(Of IEnumerable(Of BooleanSettingEditorInfo))

        Try

            Dim parameters As String = "categoryId=" & categoryId
            Dim response As Net.Http.HttpResponseMessage =
                Await HttpClient.GetAsync(
                    BaseAddress & "settings/" & GetAsyncMethodName() & "?" & parameters)

            response.EnsureSuccessStatusCode()

            Using _
                Stream = Await response.Content.ReadAsStreamAsync(),
                reader As New StreamReader(Stream),
                jsonReader As JsonTextReader = New JsonTextReader(reader)
                ' Apart from this type argument and the return type, the steps match
                ' StringSettingsByCategoryId.
                Return serializer.
                    Deserialize(Of IEnumerable(Of BooleanSettingEditorInfo))(jsonReader)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of BooleanSettingEditorInfo)
        End Try


    End Function

    Public Async Function NumericSettingsByCategoryId(
             categoryId As Integer) As Task(Of IEnumerable(Of NumericSettingEditorInfo))

        Try

            Dim parameters As String = "categoryId=" & categoryId
            Dim response As Net.Http.HttpResponseMessage =
                Await HttpClient.GetAsync(
                    BaseAddress & "settings/" & GetAsyncMethodName() & "?" & parameters)

            response.EnsureSuccessStatusCode()

            Using _
                Stream = Await response.Content.ReadAsStreamAsync(),
                reader As New StreamReader(Stream),
                jsonReader As JsonTextReader = New JsonTextReader(reader)
                Return serializer.
                    Deserialize(Of IEnumerable(Of NumericSettingEditorInfo))(jsonReader)
            End Using

        Catch ex As Exception
            ' The error log is the only trace of a failed request, since the caller receives an
            ' ordinary empty list.
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of NumericSettingEditorInfo)
        End Try


    End Function

    Public Async Function TimeSettingsByCategoryId(
             categoryId As Integer) As Task(Of IEnumerable(Of TimeSettingEditorInfo))

        Try

            Dim parameters As String = "categoryId=" & categoryId
            Dim response As Net.Http.HttpResponseMessage =
                Await HttpClient.GetAsync(
                    BaseAddress & "settings/" & GetAsyncMethodName() & "?" & parameters)

            response.EnsureSuccessStatusCode()

            Using _
                Stream = Await response.Content.ReadAsStreamAsync(),
                reader As New StreamReader(Stream),
                jsonReader As JsonTextReader = New JsonTextReader(reader)
                Return serializer.
                    Deserialize(Of IEnumerable(Of TimeSettingEditorInfo))(jsonReader)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of TimeSettingEditorInfo)
        End Try


    End Function

End Class
