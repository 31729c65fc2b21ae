' Builds the printable text of a signature slip for a room charge, with printer control codes
' added for centered lines. PrintRoomChargeSignatureSlip is the entry point. With a nonzero room
' charge id it reads the stored charge from the RoomCharges table. With an id of zero it uses the
' caller's values and the current time. Either way FormatRoomChargeSignatureSlip lays out the slip
' between a header and a footer, each built from up to five configured ticket text lines. Each
' method catches its own exceptions, logs them, and returns a fallback string instead of throwing.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports LormeTia.Enums
Imports PosExtensions.Utilities
Imports SettingsHelpers

Public Class CloudbedsSignatureSlip

    'Room Charge
    'SIGNATURE SLIP FOR CLOUDBEDS ROOM CHARGE POSTS
    Private Shared Function CenterRcptLine(ByVal tmpStr As String) As String
        ' Centers one line using escape codes for the active printer mode and cuts the text to 42
        ' characters. In any mode other than Epson or Pstar it returns an empty string, so the
        ' line is dropped from the slip entirely.
        Try
            Dim retStr As String = String.Empty

            If ReceiptPrinter.ReceiptPrinterMode = ePrinterMode.Epson Then
                ' ESC/POS sequence: ESC a 1 turns centering on and ESC ! 0 resets the print mode
                ' before GS b 1 and ESC E 1 (emphasized) are sent; after the line feed, ESC a 0
                ' and ESC ! 0 return to left alignment and default mode for the lines that follow.
                retStr = ChrW(27) & "a" & ChrW(1)
                retStr = retStr & ChrW(27) & "!" & ChrW(0)
                retStr = retStr & ChrW(29) & "b" & ChrW(1)
                retStr = retStr & ChrW(27) & "E" & ChrW(1)
                ' Trimming happens after the 42-character cut. Leading and trailing spaces are
                ' removed on Epson printers, but the Pstar branch below keeps them.
                retStr = retStr & Trim(Left$(tmpStr, 42)) & ChrW(10)
                retStr = retStr & ChrW(27) & "a" & ChrW(0)
                retStr = retStr & ChrW(27) & "!" & ChrW(0)
            ElseIf ReceiptPrinter.ReceiptPrinterMode = ePrinterMode.Pstar Then
                ' Star-style ESC GS a n alignment: character 49 ("1") centers the line and 48
                ' ("0") restores left alignment after the line feed.
                retStr = ChrW(27) & ChrW(29) & "a" & ChrW(49)
                retStr = retStr & Left$(tmpStr, 42)
                retStr = retStr & ChrW(10)
                retStr = retStr & ChrW(27) & ChrW(29) & "a" & ChrW(48)
            End If

            Return retStr
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CenterRcptLine", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Cloudbeds\CloudbedsSignatureSlip.vb", 175)
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Returns the slip text, or "error" if an exception is caught. The amount, gratuity, server,
    ''' cashier, room and folio arguments are only used when roomChargeId is zero. A stored charge
    ''' supplies all of these values from its own row.
    ''' </summary>
    Public Shared Async Function PrintRoomChargeSignatureSlip(ByVal roomChargeId As Integer,
                                                          ByVal orderId As Integer,
                                                          ByVal serverId As Integer,
                                                          ByVal cashierId As Integer,
                                                          ByVal amount As Double,
                                                          ByVal gratuity As Double,
                                                          ByVal roomNum As String,
                                                          ByVal folio As String) As Task(Of String)

        Try
            Dim strSQL As String
            Dim conn As SqlConnection
            Dim cmd As SqlCommand
            Dim rs As SqlDataReader
            Dim retStr As String = String.Empty

            ' A nonzero id means the charge has already been saved, so the slip reflects the
            ' posted record rather than the caller's values.
            If roomChargeId <> 0 Then
                'Lookup the data from the roomCharges table to get a sig slip
                strSQL = "Select * From RoomCharges Where RoomChargeId = " & roomChargeId
                conn = New SqlConnection(ConnectionString.ConnString(False))
                Using conn
                    conn.Open()
                    cmd = New SqlCommand(strSQL, conn)
                    Using cmd
                        rs = Await cmd.ExecuteReaderAsync
                        Using rs

                            ' If no row matches, retStr stays empty. If several rows match, each
                            ' is formatted and the last one wins. The server is looked up from the
                            ' ticket through UserIdFromOrderId, while the cashier comes from the
                            ' row's UserId.
                            While Await rs.ReadAsync
                                retStr = Await CloudbedsSignatureSlip.FormatRoomChargeSignatureSlip(Convert.ToInt32(rs("RoomChargeId")),
                                                                                  Convert.ToInt32(rs("TicketId")),
                                                                                  Await PosExtensions.Utilities.MiscUtilities.UserIdFromOrderId(Convert.ToInt32(rs("TicketId"))),
                                                                                  Convert.ToInt32(rs("UserId")),
                                                                                  Convert.ToString(rs("Folio")),
                                                                                  Convert.ToString(rs("RoomNum")),
                                                                                  Convert.ToDateTime(rs("TimeDateStamp")),
                                                                                  Convert.ToDouble(rs("TxAmount")),
                                                                                  Convert.ToDouble(rs("GratuityAmount")))
                            End While

                            cmd.Dispose()
                            rs.Close()
                            conn.Close()
                            conn.Dispose()
                        End Using
                    End Using
                End Using
            Else
                ' Pending charge: it has no stored record or timestamp, so Now is printed as the
                ' transaction time.
                retStr = Await CloudbedsSignatureSlip.FormatRoomChargeSignatureSlip(roomChargeId,
                                                                      orderId,
                                                                      serverId,
                                                                      cashierId,
                                                                      folio,
                                                                      roomNum,
                                                                      Now,
                                                                      amount,
                                                                      gratuity)
            End If

            Return retStr
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrintRoomChargeSignatureSlip", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Cloudbeds\CloudbedsSignatureSlip.vb", 54)
            Return "error"
        End Try
    End Function

    ''' <summary>
    ''' Lays out the slip body. The same id test is used three times: it picks the POSTED or PENDING
    ''' status, decides whether the ID line appears, and decides whether gratuity and total are
    ''' printed or left blank for handwriting.
    ''' </summary>
    Private Shared Async Function FormatRoomChargeSignatureSlip(ByVal roomChargeId As Integer,
                                                                ByVal orderId As Integer,
                                                                ByVal serverId As Integer,
                                                                ByVal cashierId As Integer,
                                                                ByVal folio As String,
                                                                ByVal roomNum As String,
                                                                ByVal txDateStamp As Date,
                                                                ByVal txAmount As Double,
                                                                ByVal gratuity As Double) As Task(Of String)
        Try
            Dim tmpSlip As String = String.Empty
            Dim txStatus As String
            Dim disclaimer1 As String
            Dim disclaimer2 As String

            ' The Integer is converted to Boolean, so any nonzero id counts as True. For example,
            ' id 57 gives POSTED and id 0 gives PENDING.
            If roomChargeId Then
                txStatus = Await _translations.TranStr(eScreenID.RoomCharge, "POSTED")
            Else
                txStatus = Await _translations.TranStr(eScreenID.RoomCharge, "PENDING")
            End If

            ' The slip opens with a CR/LF, so the header starts on a fresh line.
            tmpSlip = tmpSlip & Chr(13) & Chr(10) & Await SignatureSlipHeader()

            ' The title goes through CenterRcptLine, which ends with its own line feed; the
            ' trailing CR here comes just before the next field's CR/LF.
            tmpSlip = tmpSlip & Chr(13) & Chr(10) & CenterRcptLine(Await _translations.TranStr(eScreenID.RoomCharge, "ROOM CHARGE TRANSACTION")) & Chr(13)

            'Status
            tmpSlip = tmpSlip & Chr(13) & Chr(10) & "STATUS:           " & txStatus.ToString
            'Room Charge ID
            If roomChargeId Then
                ' Labels are padded to 18 characters so that all values start in the same column.
                tmpSlip = tmpSlip & Chr(13) & Chr(10) & "ROOM CHARGE ID:   " & roomChargeId.ToString
            End If
            'Order ID
            tmpSlip = tmpSlip & Chr(13) & Chr(10) & "ORDER ID:         " & orderId.ToString
            'Server
            tmpSlip = tmpSlip & Chr(13) & Chr(10) & "SERVER:           " & Await UserFirstLastInitial(serverId)
            'Cashier
            tmpSlip = tmpSlip & Chr(13) & Chr(10) & "CASHIER:          " & Await UserFirstLastInitial(cashierId)
            'Room Num
            tmpSlip = tmpSlip & Chr(13) & Chr(10) & "ROOM NUMBER:      " & roomNum.ToString
            'Folio Num
            tmpSlip = tmpSlip & Chr(13) & Chr(10) & "FOLIO:            " & folio.Trim

            'Tx Date
            tmpSlip = tmpSlip & Chr(13) & Chr(10) & "DATE:             " & txDateStamp.ToShortDateString & " " & Format(txDateStamp, "h:mm tt")
            'Amount
            tmpSlip = tmpSlip & Chr(13) & Chr(10) & "AMOUNT:           " & FormatCurrency(txAmount)
            ' Posted charges print real figures. For example, an amount of 40 and a gratuity of 8
            ' give a total of FormatCurrency(48) in the current culture.
            If roomChargeId Then
                'Gratuity
                tmpSlip = tmpSlip & Chr(13) & Chr(10) & "GRATUITY:         " & FormatCurrency(gratuity)
                tmpSlip = tmpSlip & Chr(13) & Chr(10) & "TOTAL:            " & FormatCurrency(txAmount + gratuity)
            Else
                'Gratuity
                tmpSlip = tmpSlip & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "GRATUITY:         " & "$.........."
                ' Pending charges get a blank line before each dotted field, leaving room for the
                ' guest to write in a tip and total by hand.
                tmpSlip = tmpSlip & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "TOTAL:            " & "$.........."
            End If

            'Signature line
            tmpSlip = tmpSlip & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "SIGNATURE:" & Chr(13) & Chr(10) & "X................................."

            ' Both disclaimers come from settings with an empty default. Lines that are blank or
            ' only spaces are skipped.
            disclaimer1 = Await GetString("RoomChargeSignatureSlipDisclaimer1", "")
            disclaimer2 = Await GetString("RoomChargeSignatureSlipDisclaimer2", "")

            'Disclaimer1
            If Len(Trim(disclaimer1)) > 0 Then tmpSlip = tmpSlip & Chr(13) & Chr(10) & CenterRcptLine(disclaimer1)
            'Disclaimer2
            If Len(Trim(disclaimer2)) > 0 Then tmpSlip = tmpSlip & If(Len(Trim(disclaimer1)) > 0, "", Chr(13) & Chr(10)) & CenterRcptLine(disclaimer2)

            ' The footer is separated from the body by one blank line.
            tmpSlip = tmpSlip & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Await SignatureSlipFooter()

            Return tmpSlip
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "FormatRoomChargeSignatureSlip", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Cloudbeds\CloudbedsSignatureSlip.vb", 119)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Reads the settings TicketTextTopLine1 through TicketTextTopLine5 in order and trims each.
    ''' Empty entries are skipped, so gaps in the numbering leave no blank lines. Each kept line is
    ''' formatted through ReceiptPrinter.PrintStoreInfo.
    ''' </summary>
    Private Shared Async Function SignatureSlipHeader() As Task(Of String)
        Try
            Dim tmpLine As String
            Dim ret As String = String.Empty
            For i = 1 To 5
                tmpLine = Trim(Await GetString("TicketTextTopLine" & i, ""))
                If Len(tmpLine) > 0 Then ret = ret & ReceiptPrinter.PrintStoreInfo(tmpLine)
            Next
            Return ret
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SignatureSlipHeader", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Cloudbeds\CloudbedsSignatureSlip.vb", 135)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Same loop as the header, but it reads TicketTextBottomLine1 through TicketTextBottomLine5.
    ''' If an exception is caught, the whole footer is replaced by an empty string.
    ''' </summary>
    Private Shared Async Function SignatureSlipFooter() As Task(Of String)
        Try
            Dim tmpLine As String
            Dim ret As String = String.Empty
            For i = 1 To 5
                tmpLine = Trim(Await GetString("TicketTextBottomLine" & i, ""))
                If Len(tmpLine) > 0 Then ret = ret & ReceiptPrinter.PrintStoreInfo(tmpLine)
            Next
            Return ret
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SignatureSlipFooter", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Cloudbeds\CloudbedsSignatureSlip.vb", 151)
            Return String.Empty
        End Try
    End Function


End Class
