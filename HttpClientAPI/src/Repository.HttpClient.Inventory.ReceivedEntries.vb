' Calls inventory endpoints of a web API with GET requests, building each URL from BaseAddress,
' the "inventory/" route, the segment from GetAsyncMethodName and a query string made from the
' arguments. Each method checks the status, parses the JSON body with the shared serializer, and
' returns either a Boolean outcome or an Inventory object. Any exception along the way, including
' a non-success status, is written to ErrorLog and becomes False or Nothing, so callers can't tell
' a server-reported false from a failed call.
Imports System.Globalization
Imports System.IO
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports System.Threading.Tasks

Imports LormeTia
Imports Newtonsoft.Json

Imports SettingsHelpers

Partial Public Class Repository

#Region "Inventory"

    ''' <summary>
    ''' Records a received-stock entry on the server and returns the server's Boolean answer, or
    ''' False when anything fails.
    ''' </summary>
    Public Async Function AddInventoryReceivedEntry(ByVal inventoryItemId As Integer, ByVal qtyReceived As Double,
                                    ByVal qtyRemaining As Double, ByVal unitCost As Double,
                                    ByVal userId As Integer, ByVal supplierId As Integer, ByVal invoiceNumber As String) As Task(Of Boolean)

        Try

            Dim query As String = "inventoryItemId=" & inventoryItemId
            ' Doubles use the invariant culture so the decimal separator is always a dot; under a
            ' culture that uses commas, 2.5 would otherwise be sent as "2,5".
            query &= "&qtyReceived=" & qtyReceived.ToString(CultureInfo.InvariantCulture)
            query &= "&qtyRemaining=" & qtyRemaining.ToString(CultureInfo.InvariantCulture)
            query &= "&unitCost=" & unitCost.ToString(CultureInfo.InvariantCulture)
            query &= "&userId=" & userId
            query &= "&supplierId=" & supplierId
            ' A null invoice number is sent as an empty value, and reserved characters are
            ' percent-encoded, so "A&B 1" becomes "A%26B%201" and can't split the query at its
            ' ampersand.
            query &= "&invoiceNumber=" & Uri.EscapeDataString(If(invoiceNumber, String.Empty))

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName() & "?" & query)

                ' Turns a non-success status into an exception, which the Catch below logs and
                ' maps to False.
                response.EnsureSuccessStatusCode()

                ' The nested Using blocks dispose the reader, stream and response even though
                ' Return exits from inside them.
                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using jsonReader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Boolean)(jsonReader)
                        End Using
                    End Using
                End Using

            End Using

        Catch ex As Exception ' Deserialize can only throw an exception, not return nothing
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes one received entry by id, following the same request pattern as above.
    ''' </summary>
    Public Async Function DeleteInventoryReceived(ByVal inventoryReceivedId As Integer) As Task(Of Boolean)

        Try

            Dim query As String = "inventoryReceivedId=" & inventoryReceivedId

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName() & "?" & query)

                response.EnsureSuccessStatusCode()

                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using jsonReader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Boolean)(jsonReader)
                        End Using
                    End Using
                End Using

            End Using

        Catch ex As Exception ' Deserialize can only throw an exception, not return nothing
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function DeleteInventoryUsage(ByVal inventoryUsageId As Integer) As Task(Of Boolean)

        Try

            Dim query As String = "inventoryUsageId=" & inventoryUsageId

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName() & "?" & query)

                response.EnsureSuccessStatusCode()

                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using jsonReader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Boolean)(jsonReader)
                        End Using
                    End Using
                End Using

            End Using

        Catch ex As Exception ' Deserialize can only throw an exception, not return nothing
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Looks up an item by barcode; a null barcode is escaped as an empty value instead of
    ''' throwing. Nothing means the call failed or the body was JSON null.
    ''' </summary>
    Public Async Function InventoryItemFromSku(ByVal barcode As String) As Task(Of Inventory)

        Try

            'https://localhost:44363/api/inventory/InventoryItemFromSku?barcode=7344700432851

            Dim query As String = "barcode=" & Uri.EscapeDataString(If(barcode, String.Empty))

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName() & "?" & query)

                response.EnsureSuccessStatusCode()

                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using jsonReader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Inventory)(jsonReader)
                        End Using
                    End Using
                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Errors are logged here and not rethrown, so callers must check for Nothing.
            Return Nothing
        End Try
    End Function

#End Region

End Class
