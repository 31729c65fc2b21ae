' Static lookups answer questions about one order, given its ticket id, by querying ticket-related
' tables through raw SqlClient commands or an AppDBContext. Each call opens and disposes its own
' connection or context, so they share no state and need no particular order. Each one catches any
' exception, logs it and returns a fallback value instead of throwing.
Imports LormeTia
Imports SettingsHelpers
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports PosExtensions.Common.DbHelpers

Partial Public Class OrderEntry

  Public Shared Async Function GetStoreIdFromOrderId(orderId As Integer) As Task(Of String)

    Try

      Dim sql As String = String.Empty
      ' Starting at "0" means an order with no matching ticket returns "0", while a failure
      ' returns an empty string.
      Dim storeId As String = "0"
      Dim dr As SqlDataReader

      sql = "Select StoreId From Tickets Where TicketId = @TicketId"

      Using conn As New SqlConnection(ConnectionString.ConnString(False))
        conn.Open()

        Using cmd As New SqlCommand(sql, conn)
          cmd.Parameters.AddWithValue("@TicketId", orderId)
          dr = Await cmd.ExecuteReaderAsync
          ' If several rows match, the last one read wins.
          While Await dr.ReadAsync
            storeId = StringOrDefault(dr("StoreId"), String.Empty)
          End While
          cmd.Dispose()
          dr.Close()

          conn.Close()
          conn.Dispose()
        End Using
      End Using

      Return storeId

    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      Return String.Empty
    End Try

  End Function


  Public Shared Async Function GuestCountFromOrderId(orderId As Integer) As Task(Of Integer)

    Try

      Dim sql As String = String.Empty
      Dim guestCount As Integer = 0
      Dim dr As SqlDataReader

      ' Distinct makes the row count equal the number of different GuestId values; details with
      ' guests 1, 1 and 2 give a count of 2.
      sql = "Select Distinct GuestId From TicketDetails Where TicketId = " & orderId

      Using conn As New SqlConnection(ConnectionString.ConnString(False))
        conn.Open()

        Using cmd As New SqlCommand(DatabaseRoutines.CleanSql(sql), conn)
          dr = Await cmd.ExecuteReaderAsync
          While Await dr.ReadAsync
            guestCount += 1
          End While
          dr.Close()

          conn.Close()
          conn.Dispose()
        End Using
      End Using

      Return guestCount

    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' On failure the count falls back to 1, not 0.
      Return 1
    End Try

  End Function

  Public Shared Async Function IsDrawerResetOrArchived(orderId As Integer) As Task(Of Boolean)

    Try

      Using DB As New AppDBContext
        ' True only when the ticket exists and is neither archived nor drawer-reset; a missing
        ' ticket or any error gives False.
        Return Await DB.Tickets.AnyAsync(Function(x) x.TicketId = orderId AndAlso x.Archived = False AndAlso x.DrawerReset = False)
      End Using

    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      Return False
    End Try

  End Function

  Public Shared Async Function OrderHasPrepTickets(orderId As Integer) As Task(Of Boolean)

    Try

      Using DB As New AppDBContext
        Return Await DB.PrepTickets.AnyAsync(Function(x) x.TicketId = orderId)
      End Using

    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      Return False
    End Try

  End Function

  Public Shared Async Function OrderHasSignatureSlips(orderId As Integer) As Task(Of Boolean)

    Try
      Using DB As New AppDBContext
        ' A signature slip is recognised only by a note whose text begins with this marker.
        Return Await DB.OrderNotes.AnyAsync(Function(x) x.TicketId = orderId AndAlso x.Note.StartsWith("---signature-slip---"))
      End Using

    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      Return False
    End Try

  End Function

End Class
