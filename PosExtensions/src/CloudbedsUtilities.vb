' Helpers for the hotel interface. One reads a registry setting to tell whether the interface is
' on. The others write room charges and transaction records through AppDBContext, or read those
' records back newest first. Each database call opens its own short-lived context, so nothing is
' shared between calls. Every method catches any exception, logs it and returns a default instead
' of throwing.
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports Newtonsoft.Json
Imports LormeTia
Imports System.Data.Entity
Imports System.Net.Mail
Imports PosExtensions.Cloudbeds

Public Class CloudbedsUtilities
    Public Shared Function CloudbedsInterfaceEnabled() As Boolean
        Try
            ' True only when the stored value is exactly the string "2"; a failed read is logged
            ' and yields False.
            Return RegistryHelpers.RegRead("HotelInterface", "Emulation") = "2"

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
    Public Shared Async Function InsertRoomCharge(orderId As Integer, roomNumber As String, folio As String, folioNumber As Integer, amount As Double, gratuityAmount As Double, pmsResponse As String, pmsSent As String, userId As Integer, posStationId As Integer) As Task(Of Integer)
        Try

            Using db As New AppDBContext
                ' Room number and folio are cut to 10 and 50 characters, so a 12-character room
                ' number such as ABCDEFGHIJKL is stored as ABCDEFGHIJ.
                Dim newRoomCharge As New RoomCharge With {
                    .TicketId = orderId,
                    .RoomNum = Left(roomNumber, 10),
                    .Folio = Left(folio, 50),
                    .FolioNumber = folioNumber,
                .TxAmount = amount,
                .GratuityAmount = gratuityAmount,
                .TimeDateStamp = Now,
                .PMSResponse = pmsResponse,
                .PMSSent = pmsSent,
                .UserId = userId,
                .TerminalId = posStationId,
                .Archived = False,
                .Void = False,
                .RowGuid = Guid.NewGuid,
                .IsSynced = False}
                db.RoomCharges.Add(newRoomCharge)
                Await db.SaveChangesAsync()

                ' The id is read only after SaveChangesAsync, once the entity holds the key
                ' assigned on insert; on failure the task yields 0.
                Return newRoomCharge.RoomChargeId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Public Shared Async Function SaveCloudbedsTransaction(transaction As CloudbedsTransaction) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                db.CloudbedsTransactions.Add(transaction)
                Await db.SaveChangesAsync()
                Return transaction.Id
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Public Shared Async Function GetCloudbedsTransactions() As Task(Of IEnumerable(Of CloudbedsTransaction))
        Try
            Using db As New AppDBContext
                ' On failure the task yields Nothing rather than an empty list, so callers need to
                ' check for it.
                Return Await db.CloudbedsTransactions.OrderByDescending(Function(x) x.TimeStamp).ToListAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
