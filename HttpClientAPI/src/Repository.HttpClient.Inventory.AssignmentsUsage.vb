' Wraps inventory assignment and usage operations of a remote service as asynchronous calls on the
' Repository class. Each method builds a query string from its numeric arguments and sends a GET
' to BaseAddress plus "inventory/" plus whatever GetAsyncMethodName returns. It then reads the
' JSON body as a single Boolean with the shared serializer. Any exception, including a non-success
' status, is logged to ErrorLog under the method's own name and turned into False, so callers
' cannot tell a refused operation from a failed request.
Imports System.Globalization
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository


#Region "Inventory Assignments"

    ''' <summary>
    ''' Sends the three ids and the quantity; for example (1, 42, 7, 2.5) yields
    ''' itemTypeId=1&amp;menuItemId=42&amp;inventoryItemId=7&amp;quantity=2.5. Only numbers enter
    ''' the query, so no URL encoding is applied.
    ''' </summary>
    Public Async Function InsertInventoryAssignment(itemTypeId As Integer, menuItemId As Integer, inventoryItemId As Integer, quantity As Double) As Task(Of Boolean)

        Try

            Dim params As String = "itemTypeId=" & itemTypeId
            params &= "&menuItemId=" & menuItemId
            params &= "&inventoryItemId=" & inventoryItemId
            ' A Double is formatted with the invariant culture, so 1.5 is sent as "1.5" whatever
            ' the current culture.
            params &= "&quantity=" & quantity.ToString(CultureInfo.InvariantCulture)

            ' This Using block disposes the response whether the method returns a value or throws.
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName() & "?" & params)

                ' A non-success status throws here, and the Catch below returns False instead of
                ' reading the body.
                response.EnsureSuccessStatusCode()

                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            ' Returning from inside the nested Using blocks still disposes the
                            ' reader, stream reader, stream and response, innermost first. A body
                            ' that isn't a JSON Boolean makes Deserialize throw, which also ends
                            ' in False.
                            Return serializer.Deserialize(Of Boolean)(reader)
                        End Using
                    End Using
                End Using

            End Using

        Catch ex As Exception

            ' The log tag is a literal copy of the method name, so it must be changed by hand if
            ' the method is renamed.
            ErrorLog.WriteErrorLog(ex, "InsertInventoryAssignment")

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Sends only the first two keys that InsertInventoryAssignment sends; no inventory item id is
    ''' passed.
    ''' </summary>
    Public Async Function DeleteInventoryAssignmentByMenuItemId(itemTypeId As Integer, menuItemId As Integer) As Task(Of Boolean)

        Try

            Dim params As String = "itemTypeId=" & itemTypeId
            params &= "&menuItemId=" & menuItemId

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName() & "?" & params)

                response.EnsureSuccessStatusCode()

                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Boolean)(reader)
                        End Using
                    End Using
                End Using

            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex, "DeleteInventoryAssignmentByMenuItemId")

            Return False

        End Try

    End Function

#End Region

#Region "Inventory Usage"

    ''' <summary>
    ''' Sends five values in this order: ticketDetailsId, inventoryItemId, qtyUsed, itemCost,
    ''' userId. For example, qtyUsed 0.25 and itemCost 3 go out as qtyUsed=0.25&amp;itemCost=3.
    ''' </summary>
    Public Async Function AddInventoryUsageEntry(ticketDetailsId As Integer, inventoryItemId As Integer, qtyUsed As Double, itemCost As Double, userId As Integer) As Task(Of Boolean)

        Try

            Dim params As String = "ticketDetailsId=" & ticketDetailsId
            params &= "&inventoryItemId=" & inventoryItemId
            ' qtyUsed and itemCost are formatted with the invariant culture in the same way as quantity above.
            params &= "&qtyUsed=" & qtyUsed.ToString(CultureInfo.InvariantCulture)
            params &= "&itemCost=" & itemCost.ToString(CultureInfo.InvariantCulture)
            params &= "&userId=" & userId

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName() & "?" & params)

                response.EnsureSuccessStatusCode()

                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Boolean)(reader)
                        End Using
                    End Using
                End Using

            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex, "AddInventoryUsageEntry")

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Needs only the inventory item id and follows the same request, status check and Boolean read
    ''' as the methods above.
    ''' </summary>
    Public Async Function InventoryReceivedClearQuantityRemaining(inventoryItemId As Integer) As Task(Of Boolean)

        Try 'InventoryReceivedClearQuantityRemaining

            Dim params As String = "inventoryItemId=" & inventoryItemId

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName() & "?" & params)

                response.EnsureSuccessStatusCode()

                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Boolean)(reader)
                        End Using
                    End Using
                End Using

            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex, "InventoryReceivedClearQuantityRemaining")

            Return False

        End Try

    End Function

#End Region

End Class
