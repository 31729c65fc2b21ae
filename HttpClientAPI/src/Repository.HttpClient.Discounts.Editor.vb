' Wraps the server's discount endpoints as async client calls, using the class's shared
' HttpClient, BaseAddress and serializer members. Reads send the key as a query string, and writes
' post the object as a JSON body. Every response is streamed through a JsonTextReader into the
' expected type. Any exception is caught and logged under the method's name, and the method then
' returns a fallback value instead of throwing. BaseAddress must end with a path separator,
' because "discounts/..." is appended to it directly.
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers.ErrorLog

Partial Public Class Repository

    ''' <summary>
    ''' Callers never see an exception from this method. On a network error, a non-success status or
    ''' bad JSON, it logs the error and returns a blank Discount, which looks the same as a real but
    ''' empty record.
    ''' </summary>
    Public Async Function GetDiscount(discountId As Integer) As Task(Of Discount)

        Dim discount As Discount
        Try

            ' For discountId 42 the request goes to BaseAddress &
            ' "discounts/GetDiscount?discountId=42".
            Dim uri = "discountId=" & discountId

            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "discounts/GetDiscount?" & uri)
            ' A non-2xx status throws here, so control jumps to the Catch block before any body is
            ' read.
            response.EnsureSuccessStatusCode()
            ' The body is deserialized straight from the stream rather than read into a string
            ' first. The Using block disposes the reader, the stream reader and the stream
            ' together.
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync(),
                            reader = New IO.StreamReader(stream),
                            jtr = New JsonTextReader(reader)

                discount = serializer.Deserialize(Of LormeTia.Discount)(jtr)
            End Using

        Catch ex As Exception
            WriteErrorLog(ex, "GetDiscount")
            ' This fallback Discount keeps the result non-null for callers.
            discount = New LormeTia.Discount
        End Try

        Return discount

    End Function


    ''' <summary>
    ''' Follows the same pattern as GetDiscount, returning a new DiscountAssignment when the call
    ''' fails.
    ''' </summary>
    Public Async Function GetDiscountAssignment(discountAssignmentId As Integer) As Task(Of DiscountAssignment)

        Dim discountAssignment As LormeTia.DiscountAssignment
        Try

            Dim uri = "discountAssignmentId=" & discountAssignmentId

            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "discounts/GetDiscountAssignment?" & uri)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync(),
                            reader = New IO.StreamReader(stream),
                            jtr = New JsonTextReader(reader)

                discountAssignment = serializer.Deserialize(Of LormeTia.DiscountAssignment)(jtr)
            End Using

        Catch ex As Exception
            WriteErrorLog(ex, "GetDiscountAssignment")
            discountAssignment = New LormeTia.DiscountAssignment
        End Try

        Return discountAssignment

    End Function


    Public Async Function DiscountPropertyGridDropDown(menuType As Integer, itemType As Integer) As Task(Of IEnumerable(Of DescriptionIntegerValuePair))

        Dim discountList As IEnumerable(Of LormeTia.DescriptionIntegerValuePair)
        Try

            Dim uri = "menuType=" & menuType
            ' For menuType 1 and itemType 3 the query becomes "menuType=1&itemType=3".
            uri += "&" & "itemType=" & itemType

            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "discounts/DiscountPropertyGridDropDown?" & uri)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync(),
                            reader = New IO.StreamReader(stream),
                            jtr = New JsonTextReader(reader)

                discountList = serializer.Deserialize(Of IEnumerable(Of LormeTia.DescriptionIntegerValuePair))(jtr)
            End Using

        Catch ex As Exception
            WriteErrorLog(ex, "DiscountPropertyGridDropDown")
            ' An empty list lets callers enumerate the result without checking for null.
            discountList = New List(Of LormeTia.DescriptionIntegerValuePair)
        End Try

        Return discountList

    End Function


    ''' <summary>
    ''' Posts the assignment as UTF-8 JSON and reads back a single integer, which is taken as the
    ''' new assignment's id.
    ''' </summary>
    Public Async Function InsertDiscountAssignment(discountAssignment As LormeTia.DiscountAssignment) As Task(Of Integer)

        Dim discountAssignmentId As Integer
        Try
            Dim json = JsonConvert.SerializeObject(discountAssignment)
            Dim stringContent = New Net.Http.StringContent(json, System.Text.Encoding.UTF8, "application/json")
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "discounts/InsertDiscountAssignment", stringContent)
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync(),
                            reader = New IO.StreamReader(stream),
                            jtr = New JsonTextReader(reader)

                discountAssignmentId = serializer.Deserialize(Of Integer)(jtr)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "InsertDiscountAssignment")
            ' Assigning Nothing to an Integer gives 0, so a failed insert returns 0.
            discountAssignmentId = Nothing
        End Try

        Return discountAssignmentId


    End Function


    ''' <summary>
    ''' Posts the whole Discount as JSON and returns the integer the server replies with, the same
    ''' way InsertDiscountAssignment does.
    ''' </summary>
    Public Async Function SaveDiscount(discount As LormeTia.Discount) As Task(Of Integer)

        Dim discountId As Integer
        Try
            Dim json = JsonConvert.SerializeObject(discount)
            Dim stringContent = New Net.Http.StringContent(json, System.Text.Encoding.UTF8, "application/json")
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "discounts/SaveDiscount", stringContent)
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync(),
                            reader = New IO.StreamReader(stream),
                            jtr = New JsonTextReader(reader)

                discountId = serializer.Deserialize(Of Integer)(jtr)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "SaveDiscount")
            ' A failure returns 0 here too, so callers cannot tell it apart from a server reply of
            ' 0.
            discountId = Nothing
        End Try

        Return discountId


    End Function


End Class
