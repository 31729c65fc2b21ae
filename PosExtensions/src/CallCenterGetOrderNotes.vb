' Copies a call-center ticket's pending order notes onto a POS order and returns them. It reads
' each OrderNotes row with IsReceived = 0 for the ticket. For each note it inserts a copy under
' posorderId, then marks the source row received so later calls skip it. On any exception it logs
' the error and returns an empty list.
Imports LormeTia
Imports PosExtensions.Common.DbHelpers
Imports SettingsHelpers

Public Class CallCenterGetOrderNotes



  ''' <summary>
  '''  Gets the order notes from the callcenter orders
  ''' </summary>
  Public Shared Async Function GetOrderNotes(ByVal callCenterorderId As Integer, posorderId As Integer) As Task(Of IEnumerable(Of OrderNote))
    Try
      Dim sql As String = String.Empty
      'Retrieve from callcenter
      Dim lst As New List(Of OrderNote)
      Dim ordernotes As New List(Of OrderNote)
      sql = "Select Note, PrinterId, Id From OrderNotes Where IsReceived = 0 And Ticketid = " & callCenterorderId
      Using conn As New SqlClient.SqlConnection(ConnStringCallCenter)
        conn.Open()
        Using cmd As New SqlClient.SqlCommand(sql, conn)
          Using dr As SqlClient.SqlDataReader = cmd.ExecuteReader
            Do While dr.Read
              Dim order As New OrderNote
              order.Note = StringOrDefault(dr.Item("Note"), "")
              order.Id = IntOrDefault(dr.Item("Id"), 0)
              order.PrinterId = IntOrDefault(dr.Item("PrinterId"), 0)
              lst.Add(order)
              ordernotes.Add(order)
            Loop
            dr.Close()
          End Using
          conn.Close()
          conn.Dispose()
          cmd.Dispose()
        End Using
      End Using
      'Save in posADO
      For Each note In lst
        ' Apostrophes are doubled so that Don't is written as 'Don''t'. The N prefix keeps Unicode
        ' text.
        sql = "Insert Into OrderNotes(Note,TicketId,DateTimeStamp,PrinterId) Values(N'" & If(note.Note, "").Replace("'", "''") & "', " & posorderId & ", GetDate(), " & note.PrinterId & ")"
        Await mAdo.SqlExecuteAsync(sql)
        'set orderNote has recieved
        sql = "Update OrderNotes Set isReceived = 1 Where Id = " & note.Id
        mAdo.DoSqlCallCenter(sql)
      Next
      Return ordernotes
    Catch ex As Exception
      ' Notes copied before the failure stay copied, but the caller still gets an empty list.
      ErrorLog.WriteErrorLog(ex, "GetOrderNotes", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\CallCenter\CallCenterGetOrderNotes.vb", 49)
      Return New List(Of OrderNote)
    End Try
  End Function

End Class
