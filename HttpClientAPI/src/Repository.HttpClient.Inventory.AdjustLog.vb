' Sends inventory unit, aisle and adjust-log data to a web service as JSON and reads back its JSON
' replies. It uses the HttpClient, BaseAddress and serializer members of the Repository class.
' Each call builds its URL from BaseAddress, the "inventory/" segment and GetAsyncMethodName,
' checks the status, then streams the response body through a JSON reader. The three posting
' methods log any error and return 0. The name check logs and rethrows, and the adjust-log query
' lets exceptions reach the caller unlogged.
Imports System.Collections.Generic
Imports System.IO
Imports System.Net.Http
Imports SettingsHelpers
Imports LormeTia
Imports Newtonsoft.Json
Imports POSExtensions

Partial Public Class Repository

    ''' <summary>
    ''' Serializes the whole unit to JSON, posts it and returns the integer the server sends back.
    ''' Because any failure also returns 0, a caller cannot tell a failed call from a reply of 0.
    ''' </summary>
    Public Async Function UpdateInventoryUnit(inventoryUnit As LormeTia.InventoryUnit) As Task(Of Integer)

        Try
            Dim updateStr = JsonConvert.SerializeObject(inventoryUnit)
            Dim productContent = New StringContent(updateStr, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "inventory/" & GetAsyncMethodName, productContent)
            ' EnsureSuccessStatusCode throws on any non-2xx status, so that case goes to the catch
            ' block and its 0 result instead of an error body being parsed as an integer.
            response.EnsureSuccessStatusCode()
            ' Deserialize the Http Stream 
            Using stream = Await response.Content.ReadAsStreamAsync
                ' The nested Using blocks dispose the JSON reader, then the StreamReader, then the
                ' stream, even when Return leaves early.
                Using sR = New StreamReader(stream)
                    Using reader = New JsonTextReader(sR)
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
    ''' Follows the same post, check and read flow as UpdateInventoryUnit, with the aisle as the
    ''' posted body.
    ''' </summary>
    Public Async Function UpdateInventoryAisle(inventoryAisle As InventoryAisle) As Task(Of Integer)

        Try

            Dim updateStr = JsonConvert.SerializeObject(inventoryAisle)
            Dim productContent = New StringContent(updateStr, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "inventory/" & GetAsyncMethodName, productContent)
            response.EnsureSuccessStatusCode()
            ' Deserialize the Http Stream 
            Using stream = Await response.Content.ReadAsStreamAsync
                Using sR = New StreamReader(stream)
                    Using reader = New JsonTextReader(sR)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    Public Async Function InventoryItemNameExists(itemName As String) As Task(Of Boolean)

        Try

            ' A null name is sent as an empty value, and escaping keeps characters such as & or
            ' spaces inside the value; for example "A&B" is sent as itemName=A%26B rather than
            ' being split into a second parameter.
            Dim parameters As String = "itemName=" & Uri.EscapeDataString(If(itemName, String.Empty))
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName & "?" & parameters)
            response.EnsureSuccessStatusCode()
            ' Deserialize the Http Stream 
            Using stream = Await response.Content.ReadAsStreamAsync
                Using sR = New StreamReader(stream)
                    Using reader = New JsonTextReader(sR)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failed call is passed on to the caller rather than reported as "not found", so a
            ' name is never treated as free when the check could not be made.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Posts the log entry and returns the server's integer reply, or 0 after logging on any error.
    ''' </summary>
    Public Async Function SaveInventoryAdjustLogInfo(inventoryAdjustLogInfo As InventoryAdjustLogInfo) As Task(Of Integer)

        Try

            Dim updateStr = JsonConvert.SerializeObject(inventoryAdjustLogInfo)
            Dim productContent = New StringContent(updateStr, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "inventory/" & GetAsyncMethodName, productContent)
            response.EnsureSuccessStatusCode()
            ' Deserialize the Http Stream 
            Using stream = Await response.Content.ReadAsStreamAsync
                Using sR = New StreamReader(stream)
                    Using reader = New JsonTextReader(sR)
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
    ''' Has no Try block, so network, status and parsing errors all propagate to the caller without
    ''' being written to ErrorLog.
    ''' </summary>
    Public Async Function GetInventoryAdjustLog(startDate As String, endDate As String) As Task(Of IEnumerable(Of InventoryAdjustLogInfo))

        ' The date strings are placed in the query exactly as given, with no escaping, so the
        ' caller must pass them already in the form the server reads.
        Dim parameters As String = "startDate=" & startDate
        parameters &= "&endDate=" & endDate
        Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName & "?" & parameters)
        response.EnsureSuccessStatusCode()
        ' Deserialize the Http Stream 
        Using stream = Await response.Content.ReadAsStreamAsync
            Using sR = New StreamReader(stream)
                Using reader = New JsonTextReader(sR)
                    Return serializer.Deserialize(Of IEnumerable(Of InventoryAdjustLogInfo))(reader)
                End Using
            End Using
        End Using

    End Function

End Class
