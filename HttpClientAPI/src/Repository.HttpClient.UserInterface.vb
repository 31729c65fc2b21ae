' Fetches user-interface settings from the userinterface endpoints, building each route from
' GetAsyncMethodName() plus one query parameter. Replies are deserialized from the response stream
' through nested stream, text and JSON readers, all disposed on exit. Any exception is logged and
' replaced by a default: an empty list for buttons, False for the enabled check.
Imports System.IO
Imports System.Net.Http
Imports System.Threading.Tasks
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

#Region "Async User Interface"

    Public Async Function TransactionButtons(ByVal isBackOffice As Boolean) As Task(Of IEnumerable(Of uiTransactionButton))
        Try
            ' Concatenating a Boolean yields "True" or "False", so the query reads
            ' isBackOffice=True or isBackOffice=False.
            Dim param As String = "isBackOffice=" & isBackOffice
            ' The endpoint segment is whatever GetAsyncMethodName() returns for this call, not a
            ' literal, so the route depends on that helper.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "userinterface/" & GetAsyncMethodName() & "?" & param)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jreader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of uiTransactionButton))(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of uiTransactionButton)
        End Try
    End Function

    Public Async Function LoginButtonEnabled(ByVal loginButtonId As Integer) As Task(Of Boolean)
        Try
            ' An Integer concatenates as plain digits, for example loginButtonId=7.
            Dim param As String = "loginButtonId=" & loginButtonId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "userinterface/" & GetAsyncMethodName() & "?" & param)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jreader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Returning False on failure means an unreachable service makes the button report as
            ' disabled.
            Return False
        End Try
    End Function

#End Region

End Class
