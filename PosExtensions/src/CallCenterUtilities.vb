' Call-center order data is read and written for the point of sale: status history and ticket
' status through raw SQL, and tickets, users, order notes and store messages through short-lived
' AppDBContext instances. Each public method is shared and stateless, opens its own connection or
' context, and catches every exception. Each exception is passed to ErrorLog, and the method then
' returns a fallback value: 0, False, Nothing or a default colour. Because of this, callers cannot
' tell a failure from an empty or zero result.
Imports LormeTia
Imports System.Data.Entity
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Public Class CallCenterUtilities

    ''' <summary>
    ''' Doubles each apostrophe so a value can sit inside a single-quoted SQL literal, so O'Brien
    ''' becomes O''Brien. Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String

        If value Is Nothing Then Return value

        Return value.Replace("'", "''")

    End Function

    ''' <summary>
    ''' Runs two separate commands with no shared transaction. The history row is inserted first,
    ''' then the ticket's current status is overwritten. If the insert throws, the update is
    ''' skipped. If the update throws, the history row stays.
    ''' </summary>
    Public Shared Sub AddOrderStatusUpdate(orderStatusId As CallCenterEnums.eOrderStatus, note As String, callCenterTicketId As Integer, posOrderId As Integer, storeId As String, userName As String, customerInfo As String)

        Try

            Dim mSQL As String = "Insert Into OrderStatusUpdates (CallCenterTicketId, PosOrderId, OrderStatusId, StoreId, DateTime, Note, UserName, CustomerInfo) Values ( "
            ' Text values are cut with Left before escaping, so a 300-character note keeps its
            ' first 255 characters. The N prefix marks the literals as Unicode, and GetDate()
            ' stamps the row with the database server's clock rather than this machine's.
            mSQL &= callCenterTicketId & "," & posOrderId & ", " & CInt(orderStatusId) & ", '" & SqlText(storeId) & "', GetDate(), N'" & SqlText(Left(note, 255)) & "', N'" & SqlText(Left(userName, 50)) & "', N'" & SqlText(Left(customerInfo, 255)) & "')"

            mAdo.DoSqlCallCenter(mSQL)

            ' Ticket status is set to the same enum value just logged, keeping the ticket in line
            ' with its latest history entry.
            mSQL = "Update Tickets Set OrderStatus = " & CInt(orderStatusId) & " Where TicketId = " & callCenterTicketId

            mAdo.DoSqlCallCenter(mSQL)

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Maps a status to a colour name. Some statuses share a colour: DriverAssigned and NoteAdded
    ''' both use DarkMagenta, Cancelled and RecalledAndSubmitted both use Maroon, and SentToStore
    ''' matches the fallback.
    ''' </summary>
    Public Shared Function OrderStatusColor(orderStatus As CallCenterEnums.eOrderStatus) As String

        Try

            Select Case orderStatus

                Case CallCenterEnums.eOrderStatus.AnyStatus

                    Return "DimGray"

                Case CallCenterEnums.eOrderStatus.Archived

                    Return "DarkOrange"

                Case CallCenterEnums.eOrderStatus.Cancelled

                    Return "Maroon"

                Case CallCenterEnums.eOrderStatus.CheckedInAtStore

                    Return "DarkBlue"

                Case CallCenterEnums.eOrderStatus.CreditCardTransactionVoided

                    Return "Crimson"

                Case CallCenterEnums.eOrderStatus.DriverAssigned

                    Return "DarkMagenta"

                Case CallCenterEnums.eOrderStatus.DriverReturned

                    Return "ForestGreen"

                Case CallCenterEnums.eOrderStatus.DriverSentOut

                    Return "DarkOliveGreen"

                Case CallCenterEnums.eOrderStatus.NoteAdded

                    Return "DarkMagenta"

                Case CallCenterEnums.eOrderStatus.OrderPaidAndClosed

                    Return "DarkGreen"

                Case CallCenterEnums.eOrderStatus.PaidCreditAtCallCenter

                    Return "DarkKhaki"

                Case CallCenterEnums.eOrderStatus.RecalledAndSubmitted

                    Return "Maroon"

                Case CallCenterEnums.eOrderStatus.ReceivedAtStore

                    Return "DarkSlateBlue"

                Case CallCenterEnums.eOrderStatus.SentToStore

                    Return "DarkSlateGray"

                Case CallCenterEnums.eOrderStatus.SubmittedAtCallCenter

                    Return "DarkGoldenrod"

                Case CallCenterEnums.eOrderStatus.Voided

                    Return "Red"

                Case Else

                    Return "DarkSlateGray"

            End Select

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            Return "DarkSlateGray"

        End Try

    End Function

    ''' <summary>
    ''' Counts local tickets that carry a call-center ticket id above zero. It returns 0 both when
    ''' there are none and when the query fails.
    ''' </summary>
    Public Shared Async Function CallCenterOrderCountAtPos() As Task(Of Integer)

        Try

            Using _db = New AppDBContext

                Return Await _db.Tickets.Where(Function(x) x.CallCenterTicketId > 0).CountAsync

            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Any row count above zero means the user exists. A query failure reports False.
    ''' </summary>
    Public Shared Async Function UserExists(userId As Integer) As Task(Of Boolean)

        Try

            Using _db = New AppDBContext

                Dim count = Await _db.Users.Where(Function(x) x.UserId = userId).CountAsync

                Return count > 0

            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            Return False

        End Try

    End Function

    Public Shared Async Function GetDefaultUserId() As Task(Of Integer)

        Try

            Using _db = New AppDBContext

                ' No ordering is applied, so the id is whichever user row the database yields
                ' first. With no users, FirstOrDefaultAsync gives Integer's default of 0.
                Dim id As Integer = Await _db.Users.Select(Function(x) x.UserId).Take(1).FirstOrDefaultAsync

                Return id

            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Stores the slip as an order note whose text begins with a marker prefix, so readers of
    ''' OrderNotes can tell it apart from other notes on the same ticket. The note starts as not
    ''' received with printer 0.
    ''' </summary>
    Public Shared Async Function SaveSignatureSlip(signatureSlip As String, orderId As Integer, storeId As String) As Task(Of Integer)

        Try

            Using _db = New AppDBContext

                Dim note As New OrderNote

                note.Note = "---signature-slip---" & signatureSlip
                note.TicketId = orderId
                note.DateTimeStamp = Now
                note.IsReceived = False
                note.PrinterId = 0
                note.StoreId = storeId
                note.RowGuid = Guid.NewGuid

                _db.OrderNotes.Add(note)

                Await _db.SaveChangesAsync

                ' The Id is read after SaveChangesAsync, when the saved row's key has been written
                ' back to the entity. It is 0 if the save threw.
                Return note.Id

            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Follows the same steps as SaveSignatureSlip, but uses a different marker prefix and stores
    ''' the operator's name as the note text.
    ''' </summary>
    Public Shared Async Function SaveUserName(userName As String, orderId As Integer, storeId As String) As Task(Of Integer)

        Try

            Using _db = New AppDBContext

                Dim note As New OrderNote

                note.Note = "---operator---" & userName
                note.TicketId = orderId
                note.DateTimeStamp = Now
                note.IsReceived = False
                note.PrinterId = 0
                note.StoreId = storeId
                note.RowGuid = Guid.NewGuid

                _db.OrderNotes.Add(note)

                Await _db.SaveChangesAsync

                Return note.Id

            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Adds the caller's entity as given and returns its Id after the save, or 0 on failure.
    ''' </summary>
    Public Shared Async Function InsertStoreMessage(storeMessage As StoreMessage) As Task(Of Integer)

        Try

            Using _db = New AppDBContext

                _db.StoreMessages.Add(storeMessage)

                Await _db.SaveChangesAsync

                Return storeMessage.Id

            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            Return 0

        End Try

    End Function

    Public Shared Async Function GetStoreMessagesAtPos() As Task(Of IEnumerable(Of StoreMessage))

        Try

            Using _db = New AppDBContext

                ' Returns up to 50 unread messages, newest first by TimeDateStamp. An empty list
                ' means none are unread, while Nothing means the query failed.
                Dim mList = Await _db.StoreMessages _
                        .Where(Function(x) x.IsRead = False) _
                        .OrderByDescending(Function(x) x.TimeDateStamp) _
                        .Take(50) _
                        .ToListAsync

                Return mList

            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            Return Nothing

        End Try

    End Function

    Public Shared Async Function MessageReadAtPos(id As Integer) As Task(Of Integer)

        Try

            Using _db = New AppDBContext

                ' When no message has this id, mRecord is Nothing and setting IsRead throws. The
                ' catch then logs the error and returns 0 instead of the id.
                Dim mRecord = Await _db.StoreMessages.Where(Function(x) x.Id = id).FirstOrDefaultAsync

                mRecord.IsRead = True

                Await _db.SaveChangesAsync

                Return id

            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            Return 0

        End Try

    End Function

End Class
