' Wraps inventory GET endpoints of the remote service. Each method builds a query string, sends it
' under the inventory route, and streams the JSON body straight into the shared serializer instead
' of reading it as a string first. All three handle failure the same way: a non-success status or
' any exception during the request or parsing is written to the error log and an empty list is
' returned, so callers cannot tell a failed call from a result with no records.
Imports LormeTia
Imports System.IO
Imports System.Globalization
Imports Newtonsoft.Json
Imports System.Net.Http
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' Returns the assignments for one inventory id, or an empty list on failure rather than
    ''' throwing.
    ''' </summary>
    Public Async Function GetInventoryItemAssignments(inventoryId As Integer) As Task(Of IEnumerable(Of InventoryItemAssignment))
        Try

            Dim stringParameters = "inventoryId=" & inventoryId

            Dim response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "inventory/" & "GetInventoryItemAssignments" & "?" & stringParameters)
            ' Any non-2xx status throws here, which sends control to the Catch block instead of
            ' trying to parse an error body.
            response.EnsureSuccessStatusCode()
            Using responseStream = Await response.Content.ReadAsStreamAsync

                Using sr As New StreamReader(responseStream)
                    Using reader As New JsonTextReader(sr)
                        ' Returning from inside the nested Using blocks still disposes the reader,
                        ' the StreamReader and the stream, in reverse order.
                        Return Me.serializer.Deserialize(Of IEnumerable(Of InventoryItemAssignment))(reader)
                    End Using
                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of InventoryItemAssignment)
        End Try
    End Function

    Public Async Function GetInventoryReceivedLog(startDate As Date, endDate As Date, queryType As Enums.InventoryReceivedLogType, Optional inventoryId As Integer = 0) As Task(Of IEnumerable(Of InventoryReceivedLogInfo))
        Try

            ' Dates are formatted with the invariant culture, so the query text does not depend on
            ' the client's regional settings.
            Dim stringParameters = "startDate=" & Uri.EscapeDataString(startDate.ToString("s", CultureInfo.InvariantCulture))
            ' The "s" pattern gives yyyy-MM-ddTHH:mm:ss, and EscapeDataString encodes the colons
            ' so they survive in the query string.
            stringParameters &= "&endDate=" & Uri.EscapeDataString(endDate.ToString("s", CultureInfo.InvariantCulture))
            ' The enum goes out as its numeric value, so changing a member's number changes what
            ' the server receives.
            stringParameters &= "&queryType=" & CStr(CInt(queryType))
            ' inventoryId is always sent, and the default 0 goes out as inventoryId=0 rather than
            ' being omitted.
            stringParameters &= "&inventoryId=" & inventoryId

            Dim response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "inventory/" & "GetInventoryReceivedLog" & "?" & stringParameters)
            response.EnsureSuccessStatusCode()
            Using responseStream = Await response.Content.ReadAsStreamAsync

                Using sr As New StreamReader(responseStream)
                    Using reader As New JsonTextReader(sr)
                        Return Me.serializer.Deserialize(Of IEnumerable(Of InventoryReceivedLogInfo))(reader)
                    End Using
                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of InventoryReceivedLogInfo)
        End Try
    End Function

    Public Async Function GetInventoryUsageLog(startDate As Date, endDate As Date, Optional inventoryId As Integer = 0) As Task(Of IEnumerable(Of InventoryUsageLogInfo))
        Try

            Dim stringParameters = "startDate=" & Uri.EscapeDataString(startDate.ToString("s", CultureInfo.InvariantCulture))
            stringParameters &= "&endDate=" & Uri.EscapeDataString(endDate.ToString("s", CultureInfo.InvariantCulture))
            stringParameters &= "&inventoryId=" & inventoryId

            ' Dates are encoded the same way as in the received log, but there is no queryType
            ' parameter, and the action segment comes from GetAsyncMethodName.
            Dim response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "inventory/" & GetAsyncMethodName() & "?" & stringParameters)
            response.EnsureSuccessStatusCode()
            Using responseStream = Await response.Content.ReadAsStreamAsync

                Using sr As New StreamReader(responseStream)
                    Using reader As New JsonTextReader(sr)
                        Return Me.serializer.Deserialize(Of IEnumerable(Of InventoryUsageLogInfo))(reader)
                    End Using
                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of InventoryUsageLogInfo)
        End Try
    End Function

End Class
