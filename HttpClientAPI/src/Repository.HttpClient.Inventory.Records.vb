' Five async lookups each fetch one inventory record by integer id from an
' "inventory/<Name>?id=<id>" endpoint and turn the JSON body into the matching LormeTia type.
' Every method follows the same path: build the query, GET it through the class's shared
' HttpClient against BaseAddress, reject non-success statuses, then stream the body through the
' shared serializer. Any exception along the way is written to ErrorLog and swallowed, and a
' freshly constructed empty instance is returned in its place.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' Returns the deserialized item. On any failure it returns a new, empty Inventory rather than
    ''' throwing, so callers cannot tell a failed request from a blank record.
    ''' </summary>
    Public Async Function InventoryItem(id As Integer) As Task(Of Inventory)

        Try

            ' For id 42 this gives "id=42", and the full request becomes BaseAddress &
            ' "inventory/InventoryItem?id=42".
            Dim params As String = "id=" & id

            ' The URL is built by plain concatenation, so BaseAddress must already end with its
            ' path separator.
            Dim httpResponseMessage As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/InventoryItem?" & params)

            ' This throws for any non-2xx status, such as 404. The Catch below handles it, so an
            ' unknown id yields an empty Inventory.
            httpResponseMessage.EnsureSuccessStatusCode()

            ' The body is read as a stream rather than a string, so Json.NET parses it
            ' incrementally. The three Using blocks dispose the reader chain once Return has
            ' produced its value.
            Using stream As Stream = Await httpResponseMessage.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(reader)

                        Return serializer.Deserialize(Of Inventory)(jsonReader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' The logged exception is not rethrown; the fallback below is the only signal the
            ' caller gets.
            ErrorLog.WriteErrorLog(ex)
            Return New Inventory()
        End Try

    End Function

    ''' <summary>
    ''' Same flow as InventoryItem, against "inventory/InventoryCategory". On failure it returns an
    ''' empty category.
    ''' </summary>
    Public Async Function InventoryCategory(id As Integer) As Task(Of LormeTia.InventoryCategory)

        Try

            Dim params As String = "id=" & id

            Dim httpResponseMessage As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/InventoryCategory?" & params)

            httpResponseMessage.EnsureSuccessStatusCode()

            Using stream As Stream = Await httpResponseMessage.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(reader)

                        Return serializer.Deserialize(Of LormeTia.InventoryCategory)(jsonReader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New LormeTia.InventoryCategory()
        End Try

    End Function

    ''' <summary>
    ''' Same flow for units. A bad status or JSON that cannot be parsed gives a new InventoryUnit.
    ''' </summary>
    Public Async Function InventoryUnit(id As Integer) As Task(Of LormeTia.InventoryUnit)

        Try

            Dim params As String = "id=" & id

            Dim httpResponseMessage As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/InventoryUnit?" & params)

            httpResponseMessage.EnsureSuccessStatusCode()

            Using stream As Stream = Await httpResponseMessage.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(reader)

                        Return serializer.Deserialize(Of LormeTia.InventoryUnit)(jsonReader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New LormeTia.InventoryUnit()
        End Try

    End Function

    ''' <summary>
    ''' The endpoint is InventorySupplier, but the result deserializes into Supplier, and an empty
    ''' Supplier is returned on error.
    ''' </summary>
    Public Async Function InventorySupplier(id As Integer) As Task(Of Supplier)

        Try

            Dim params As String = "id=" & id

            Dim httpResponseMessage As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/InventorySupplier?" & params)

            httpResponseMessage.EnsureSuccessStatusCode()

            Using stream As Stream = Await httpResponseMessage.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(reader)

                        Return serializer.Deserialize(Of Supplier)(jsonReader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New Supplier()
        End Try

    End Function

    ''' <summary>
    ''' Same flow for aisles, with a new InventoryAisle returned when the request or parsing fails.
    ''' </summary>
    Public Async Function InventoryAisle(id As Integer) As Task(Of LormeTia.InventoryAisle)

        Try

            Dim params As String = "id=" & id

            Dim httpResponseMessage As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/InventoryAisle?" & params)

            httpResponseMessage.EnsureSuccessStatusCode()

            Using stream As Stream = Await httpResponseMessage.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(reader)

                        Return serializer.Deserialize(Of LormeTia.InventoryAisle)(jsonReader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New LormeTia.InventoryAisle()
        End Try

    End Function

End Class
