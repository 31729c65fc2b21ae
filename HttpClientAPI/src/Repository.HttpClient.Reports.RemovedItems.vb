' Requests employee, removed-item and card-transaction reports from reports endpoints, each from a
' sql string that is escaped into the query, and deserializes the JSON rows. The functions name
' their endpoint with GetAsyncMethodName(NameOf(...)), so renaming a function changes the URL it
' calls. Each result goes through one local, set either by the deserializer or by an empty list
' after logging in the Catch. A single Return at the end hands back whichever value was set.
' Logging passes the function name, through NameOf, together with the exception and further fixed
' arguments.
Imports LormeTia
Imports SettingsHelpers
Imports Newtonsoft.Json
Partial Public Class Repository


    ''' <summary>
    ''' NameOf ties the endpoint segment to this function's name at compile time, so renaming the
    ''' function also points the request at a differently named endpoint.
    ''' </summary>
    Public Async Function EmployeesSummaryReport(sql As String) As Task(Of IEnumerable(Of EmployeesSummaryReportInfo))
        Dim Response As Net.Http.HttpResponseMessage

        Dim ListOfObjects As IEnumerable(Of EmployeesSummaryReportInfo)
        ' The query is built before the Try, so a null sql throws outside the handler. In an Async
        ' function that exception faults the returned Task instead of producing an empty list.
        Dim Sqlstring As String = "sql=" & Uri.EscapeDataString(sql)

        Try
            ' A non-success status throws on the next line and is handled like any other failure.
            Response = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName(NameOf(EmployeesSummaryReport)) & "?" & Sqlstring)
            Response.EnsureSuccessStatusCode()
            Using responseStream As System.IO.Stream = Await Response.Content.ReadAsStreamAsync
                Using responseStreamReader As New System.IO.StreamReader(responseStream)
                    ' A JSON null body leaves ListOfObjects as Nothing, and the final Return
                    ' passes that through.
                    Using jsonTextReader As New JsonTextReader(responseStreamReader)
                        'Deserialize the object
                        ListOfObjects = serializer.Deserialize(Of IEnumerable(Of EmployeesSummaryReportInfo))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' NameOf keeps the logged function name correct after a rename; the remaining
            ' arguments are fixed values passed straight to ErrorLog.
            ErrorLog.WriteErrorLog(ex, NameOf(EmployeesSummaryReport), "C:\Users\developer\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Reports.vb", 165)
            ' Assigning here instead of returning lets the single Return below serve both the
            ' success path and the failure path.
            ListOfObjects = New List(Of EmployeesSummaryReportInfo)
        End Try
        ' Every path that gets here has set ListOfObjects, either from the response or in the
        ' Catch.
        Return ListOfObjects
    End Function

    ''' <summary>
    ''' Removed items by user follow the same flow, with their own row type and NameOf-derived
    ''' endpoint.
    ''' </summary>
    Public Async Function RemovedItemsByUserReport(sql As String) As Task(Of IEnumerable(Of RemovedItemsByUserReportInfo))
        Dim Response As Net.Http.HttpResponseMessage

        Dim ListOfObjects As IEnumerable(Of RemovedItemsByUserReportInfo)
        Dim Sqlstring As String = "sql=" & Uri.EscapeDataString(sql)

        Try
            Response = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName(NameOf(RemovedItemsByUserReport)) & "?" & Sqlstring)
            Response.EnsureSuccessStatusCode()
            Using responseStream As System.IO.Stream = Await Response.Content.ReadAsStreamAsync
                Using responseStreamReader As New System.IO.StreamReader(responseStream)
                    Using jsonTextReader As New JsonTextReader(responseStreamReader)
                        'Deserialize the object
                        ListOfObjects = serializer.Deserialize(Of IEnumerable(Of RemovedItemsByUserReportInfo))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(RemovedItemsByUserReport), "C:\Users\developer\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Reports.vb", 185)
            ListOfObjects = New List(Of RemovedItemsByUserReportInfo)
        End Try
        Return ListOfObjects
    End Function

    ''' <summary>
    ''' The order-type variant builds its query outside the Try in the same way, with the same
    ''' null-sql behaviour.
    ''' </summary>
    Public Async Function RemovedItemsByOrderTypeReport(sql As String) As Task(Of IEnumerable(Of RemovedItemsByOrderTypeReportInfo))
        Dim Response As Net.Http.HttpResponseMessage

        Dim ListOfObjects As IEnumerable(Of RemovedItemsByOrderTypeReportInfo)
        Dim Sqlstring As String = "sql=" & Uri.EscapeDataString(sql)

        Try
            Response = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName(NameOf(RemovedItemsByOrderTypeReport)) & "?" & Sqlstring)
            Response.EnsureSuccessStatusCode()
            Using responseStream As System.IO.Stream = Await Response.Content.ReadAsStreamAsync
                Using responseStreamReader As New System.IO.StreamReader(responseStream)
                    Using jsonTextReader As New JsonTextReader(responseStreamReader)
                        'Deserialize the object
                        ListOfObjects = serializer.Deserialize(Of IEnumerable(Of RemovedItemsByOrderTypeReportInfo))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(RemovedItemsByOrderTypeReport), "C:\Users\developer\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Reports.vb", 205)
            ListOfObjects = New List(Of RemovedItemsByOrderTypeReportInfo)
        End Try
        Return ListOfObjects
    End Function

    ''' <summary>
    ''' Card transactions by server log through ErrorLog with their own NameOf label and return an
    ''' empty list on failure, like the others.
    ''' </summary>
    Public Async Function CreditCardTransactionsByServerReport(sql As String) As Task(Of IEnumerable(Of CreditCardTransactionsByServerReportInfo))
        Dim Response As Net.Http.HttpResponseMessage

        Dim ListOfObjects As IEnumerable(Of CreditCardTransactionsByServerReportInfo)
        Dim Sqlstring As String = "sql=" & Uri.EscapeDataString(sql)

        Try
            Response = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName(NameOf(CreditCardTransactionsByServerReport)) & "?" & Sqlstring)
            Response.EnsureSuccessStatusCode()
            Using responseStream As System.IO.Stream = Await Response.Content.ReadAsStreamAsync
                Using responseStreamReader As New System.IO.StreamReader(responseStream)
                    Using jsonTextReader As New JsonTextReader(responseStreamReader)
                        'Deserialize the object
                        ListOfObjects = serializer.Deserialize(Of IEnumerable(Of CreditCardTransactionsByServerReportInfo))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(CreditCardTransactionsByServerReport), "C:\Users\developer\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Reports.vb", 225)
            ListOfObjects = New List(Of CreditCardTransactionsByServerReportInfo)
        End Try
        Return ListOfObjects
    End Function

End Class
