' Reads the RemoteDisplayLog table for one display through ADO.NET. One method returns the ticket
' most recently marked bumped, and the other turns up to 500 unbumped rows into
' RemoteDisplayLogEntry objects. Each method opens its own connection and reads it with an async
' reader. Each closes the reader and connection on the success path, and a Finally block covers
' early exits. Errors go to ErrorLog and are replaced by zero or Nothing, so callers cannot tell a
' failure apart from an empty result.
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Public Class RemoteDisplay

    ''' <summary>
    ''' Returns the TicketId of the newest bumped row for the given display, or 0 when there is
    ''' none. Because the query takes Top 1, the read loop runs at most once.
    ''' </summary>
    Public Shared Async Function GetLastBumpedOrderId(prepPrinterId As Integer) As Task(Of Integer)
        Try
            Dim conn As SqlConnection = New SqlConnection(ConnectionString.ConnString())
            Dim cmd As New SqlCommand
            Dim reader As SqlDataReader = Nothing
            Dim ticketId As Integer = 0

            Dim query_ As String = "Select Top 1 TicketId From RemoteDisplayLog Where isBumped <> 0 And RemoteDisplayId = @RemoteDisplayId Order By BumpedDateTime Desc"

            Try
                conn.Open()
                Dim selectCommand As New SqlCommand(query_, conn)
                selectCommand.Parameters.AddWithValue("@RemoteDisplayId", prepPrinterId)
                reader = Await selectCommand.ExecuteReaderAsync()
                While Await reader.ReadAsync()
                    ticketId = reader("TicketId")
                End While

                reader.Close()
                conn.Close()
                ' Setting conn to Nothing after Close makes the Finally block skip Dispose on the
                ' normal path, while an exception still reaches Dispose.
                conn = Nothing

                Return ticketId
            Finally
                If reader IsNot Nothing Then reader.Close()
                If conn IsNot Nothing Then conn.Dispose()
            End Try
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Gathers the pending rows for one display. An entry is flagged IsNew when its log id is
    ''' absent from RemoteDisplayLogIDs. Returns Nothing if any step throws.
    ''' </summary>
    Public Shared Async Function RemoteDisplayLoadTickets(OrderTypesQuery As String, PrepPrinterId As Integer, RemoteDisplayLogIDs As List(Of Integer)) As Task(Of RemoteDisplayLogInfo)
        Try
            Dim remoteLogInfo As New RemoteDisplayLogInfo

            Dim queryLimit As Integer = 0
            Dim webOrder As Boolean = False
            Dim CustomerName = "", Phone = ""
            Dim IsOptional As Boolean = False, IsDeleted As Boolean = False

            Dim sendDateTimePoints As String
            sendDateTimePoints = "datepart(year,[SendDateTime]) as sYear, datepart(month,[SendDateTime]) as sMonth, "
            sendDateTimePoints += "datepart(day,[SendDateTime]) as sDay, datepart(hour,[SendDateTime]) as sHour, datepart(minute,[SendDateTime]) as sMinute"

            Dim oQuery As String = "Select Top 500 *, " & sendDateTimePoints & " From RemoteDisplayLog Where isBumped = 0 and RemoteDisplayId = @RemoteDisplayId"
            ' OrderTypesQuery is appended straight after the display filter, so it must be empty
            ' or begin with its own connector such as " And ...". Sorting by TicketId and then by
            ' log id keeps each ticket's rows together in insertion order.
            oQuery += OrderTypesQuery & " Order By TicketId, RemoteDisplayLogId Asc"
            ' This rewrites every "Now()" in the finished text to "GetDate()", including any inside
            ' OrderTypesQuery.
            oQuery = oQuery.Replace("Now()", "GetDate()")

            Dim conn As SqlConnection = New SqlConnection(ConnectionString.ConnString())
            Dim reader As SqlDataReader = Nothing

            Try
                conn.Open()
                Dim selectCommand As New SqlCommand(oQuery, conn)
                selectCommand.Parameters.AddWithValue("@RemoteDisplayId", PrepPrinterId)
                reader = Await selectCommand.ExecuteReaderAsync()

                While Await reader.ReadAsync()
                    ' These per-row values are reset on every pass so that a name, phone or web
                    ' flag from an earlier row cannot carry over to the next one.
                    CustomerName = "" : Phone = "" : Dim OrderInstruction As String = ""
                    webOrder = False : queryLimit += 1
                    Dim baseTime As DateTime = reader("SendDateTime")

                    OrderInstruction = DbHelpers.StringOrDefault(reader("OrderInstruction"))

                    Phone = DbHelpers.StringOrDefault(reader("PhoneNumber"))
                    IsOptional = DbHelpers.BoolOrDefault(reader("IsOptional"))
                    IsDeleted = DbHelpers.BoolOrDefault(reader("IsDeleted"))
                    Dim IsNew As Boolean = Not RemoteDisplayLogIDs.Contains(reader("RemoteDisplayLogId"))

                    Dim rName As String = DbHelpers.StringOrDefault(reader("CustomerName"))
                    If rName.Length > 0 Then
                        ' A case-insensitive "web" prefix marks a web order, and the prefix is cut
                        ' from the displayed name. For example, "WebAnna" becomes "Anna", and "web
                        ' Lee" becomes " Lee" with the space kept.
                        If Strings.Left(rName, 3).ToLower = "web" Then webOrder = True Else webOrder = False
                        CustomerName = rName
                        If webOrder = True Then CustomerName = Strings.Right(CustomerName, Strings.Len(CustomerName) - 3)
                    End If

                    Dim tempItem As String = DbHelpers.StringOrDefault(reader("ItemName"))
                    ' Removes every character from code 0 to 31 from the item name, including tabs
                    ' and line breaks.
                    For i = 0 To 31
                        tempItem = tempItem.Replace(Strings.ChrW(i), "")
                    Next

                    ' Most columns are converted implicitly. A DBNull in a field such as TicketId
                    ' or Quantity throws here, which sends the whole call to the Catch block and
                    ' returns Nothing.
                    remoteLogInfo.RemoteDisplayLogEntries.Add(New RemoteDisplayLogEntry() With {
                        .TicketId = reader("TicketId"),
                        .isModifier = IsOptional,
                        .ItemQty = reader("Quantity"),
                        .ItemName = tempItem,
                        .ItemPrice = reader("Price"),
                        .Time = baseTime,
                        .isDeleted = IsDeleted,
                        .LogId = reader("RemoteDisplayLogId"),
                        .ItemId = reader("ItemId"),
                        .ItemTypeId = reader("ItemTypeId"),
                        .GuestId = reader("GuestId"),
                        .OrderTypeId = reader("OrderTypeId"),
                        .OrderInstruction = OrderInstruction,
                        .TicketDetailsId = reader("TicketDetailsId"),
                        .CustomerName = CustomerName,
                        .PhoneNumber = Phone,
                        .IsNew = IsNew,
                        .IsWebOrder = webOrder,
                        .RemoteDisplayLogID = reader("RemoteDisplayLogId")
                    })
                    ' This is set once any row is new and stays at its default when no row is
                    ' new.
                    If IsNew Then remoteLogInfo.NewEntryAdded = True
                End While

                reader.Close()
                conn.Close()
                conn = Nothing

                Return remoteLogInfo
            Finally
                If reader IsNot Nothing Then reader.Close()
                If conn IsNot Nothing Then conn.Dispose()
            End Try
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
