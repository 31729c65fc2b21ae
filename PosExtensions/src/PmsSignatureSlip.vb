' Builds the text of a room-charge signature slip for a receipt printer. PrintPmsSignatureSlip
' either loads a posted charge from the RoomCharges table or takes the caller's values for a
' pending one, then passes them to FormatRoomChargeSignatureSlip. That method puts labeled lines
' between a header and a footer, each built from up to five configured text lines. CenterRcptLine
' formats the title, disclaimers, header and footer lines. Failures are logged and become an empty
' string, or "error" from the public entry point.
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Public Class PmsSignatureSlip
    ''' <summary>
    ''' Wraps at most 42 characters of the text in control sequences for the current printer mode
    ''' and ends it with a line feed, so successive calls stack as separate lines. In any mode other
    ''' than the two handled here it returns an empty string, so the title, disclaimers, header and
    ''' footer all drop out of the slip.
    ''' </summary>
    Private Shared Function CenterRcptLine(ByVal tmpStr As String) As String
        Try
            Dim workStr As String = String.Empty

            If ReceiptPrinter.ReceiptPrinterMode = ePrinterMode.HtmlToSqlEpson Then
                workStr = ChrW(27) & "a" & ChrW(1)
                workStr = workStr & ChrW(27) & "!" & ChrW(0)
                ' turn on bold
                workStr = workStr & ChrW(29) & "b" & ChrW(1)
                workStr = workStr & ChrW(27) & "E" & ChrW(1)
                ' Only this branch trims the truncated text; the mini-printer branch keeps leading
                ' and trailing spaces.
                workStr = workStr & Trim(Left(tmpStr, 42)) & ChrW(10)
                ' alignment and bold off
                workStr = workStr & ChrW(27) & "a" & ChrW(0)
                workStr = workStr & ChrW(27) & "!" & ChrW(0)
            ElseIf ReceiptPrinter.ReceiptPrinterMode = ePrinterMode.HtmlToSqlPcMiniPrinter Then
                workStr = ChrW(27) & ChrW(29) & "a" & ChrW(49)
                workStr = workStr & Left(tmpStr, 42)
                workStr = workStr & ChrW(10)
                ' alignment off
                workStr = workStr & ChrW(27) & ChrW(29) & "a" & ChrW(48)
            End If

            Return workStr
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    '
    Public Shared Async Function PrintPmsSignatureSlip(roomChargeId As Integer, orderId As Integer, serverId As Integer, cashierId As Integer, amount As Double, gratuity As Double, roomNum As String, folio As String) As Task(Of String)
        Try
            Dim Text As String = String.Empty
            ' 
            If roomChargeId <> 0 Then
                Dim sql As String = "Select * From RoomCharges Where RoomChargeId = @RoomChargeId"
                Dim rdr As SqlClient.SqlDataReader
                Using locCn As New SqlClient.SqlConnection(ConnString(False))
                    locCn.Open()
                    Using locCmd As New SqlClient.SqlCommand(sql, locCn)
                        locCmd.Parameters.AddWithValue("@RoomChargeId", roomChargeId)
                        rdr = Await locCmd.ExecuteReaderAsync
                        Do While (Await rdr.ReadAsync())
                            ' The server is looked up from the order through UserIdFromOrderId,
                            ' while the cashier is the UserId stored on the charge. Each matching
                            ' row overwrites Text, and if no row matches the result stays an empty
                            ' string.
                            Text = Await FormatRoomChargeSignatureSlip(Convert.ToInt32(rdr("RoomChargeId")), Convert.ToInt32(rdr("TicketId")), Await Utilities.MiscUtilities.UserIdFromOrderId(Convert.ToInt32(rdr("TicketId"))), Convert.ToInt32(rdr("UserId")), Convert.ToString(rdr("Folio")), Convert.ToString(rdr("RoomNum")), Convert.ToDateTime(rdr("TimeDateStamp")), Convert.ToDouble(rdr("TxAmount")), Convert.ToDouble(rdr("GratuityAmount")))
                        Loop
                        locCmd.Dispose()
                        rdr.Close()
                        locCn.Close()
                        locCn.Dispose()
                    End Using
                End Using
            Else
                ' Pending charge: the caller's values are used, and the current time is printed as
                ' the transaction date.
                Text = Await FormatRoomChargeSignatureSlip(roomChargeId, orderId, serverId, cashierId, folio, roomNum, Now, amount, gratuity)
            End If
            '
            Return Text
        Catch ex As Exception
            WriteErrorLog(ex)
            ' Returning the literal "error" lets callers tell a failure apart from the empty
            ' string of a missing row.
            Return "error"
        End Try
    End Function
    '
    Private Shared Async Function FormatRoomChargeSignatureSlip(roomChargeId As Integer, orderId As Integer, serverId As Integer, cashierId As Integer, folio As String, roomNum As String, txDateStamp As Date, txAmount As Double, gratuity As Double) As Task(Of String)
        Try
            Dim workStr As String = String.Empty
            Dim statusStr As String
            Dim locFmtString As String
            Dim locStr2 As String
            Dim disclaimer1 As String
            Dim disclaimer2 As String
            Dim workstr2 As String
            '
            If roomChargeId <> 0 Then
                statusStr = Await _translations.TranStr(eScreenID.PublicWords, "POSTED")
            Else
                statusStr = Await _translations.TranStr(eScreenID.PublicWords, "PENDING")
            End If
            '
            workstr2 = workStr
            workStr = workstr2 & vbNewLine & Await SignatureSlipHeader()
            '
            workStr = workStr & vbNewLine & CenterRcptLine(Await _translations.TranStr(eScreenID.PublicWords, "ROOM CHARGE TRANSACTION")) & vbCr
            ' Each label is padded to 18 characters, so all values start in the same column.
            workStr = workStr & vbNewLine & "STATUS:           " & statusStr.ToString
            If roomChargeId <> 0 Then
                workStr = workStr & vbNewLine & "ROOM CHARGE ID:   " & roomChargeId.ToString
            End If
            workStr = workStr & vbNewLine & "ORDER ID:         " & orderId.ToString
            workStr = workStr & vbNewLine & "SERVER:           " & Utilities.MiscUtilities.UserFirstLastInitial(serverId).ToString
            workStr = workStr & vbNewLine & "CASHIER:          " & Utilities.MiscUtilities.UserFirstLastInitial(cashierId).ToString
            workStr = workStr & vbNewLine & "ROOM NUMBER:      " & roomNum.ToString
            workStr = workStr & vbNewLine & "FOLIO:            " & folio.Trim
            workStr = workStr & vbNewLine & "DATE:             " & txDateStamp.ToShortDateString & " " & Format(txDateStamp, "h:mm tt")
            workStr = workStr & vbNewLine & "AMOUNT:           " & FormatCurrency(txAmount)
            If roomChargeId <> 0 Then
                workStr = workStr & vbNewLine & "GRATUITY:         " & FormatCurrency(gratuity)
                ' The total is the plain sum. For example, an amount of 40 and a gratuity of 6
                ' print as 46 in the current culture's currency format.
                workStr = workStr & vbNewLine & "TOTAL:            " & FormatCurrency(txAmount + gratuity)
            Else
                ' has to be no gratuity at this point
                workStr = workStr & vbNewLine & vbNewLine & "GRATUITY:         " & "$.........."
                workStr = workStr & vbNewLine & vbNewLine & "TOTAL:            " & "$.........."
            End If
            '
            workStr = workStr & vbNewLine & vbNewLine & "SIGNATURE:" & vbNewLine & "X................................."
            '
            disclaimer1 = Await Utilities.MiscUtilities.GetString("RoomChargeSignatureSlipDisclaimer1", "")

            locStr2 = disclaimer1

            disclaimer2 = Await Utilities.MiscUtilities.GetString("RoomChargeSignatureSlipDisclaimer2", "")

            locFmtString = disclaimer2

            ' A disclaimer prints only when its setting is nonblank after trimming, and a missing
            ' setting reads as an empty string.
            If Len(Trim(locStr2)) > 0 Then
                workStr = workStr & vbNewLine & CenterRcptLine(locStr2)
            End If
            If Len(Trim(locFmtString)) > 0 Then
                ' A newline is added here only when the first disclaimer is not printed. Otherwise
                ' this text follows the line feed that ends the first disclaimer.
                workStr = workStr & If(Len(Trim(locStr2)) > 0, "", vbNewLine) & CenterRcptLine(locFmtString)
            End If
            '
            workstr2 = workStr
            ' The footer is appended last, after two line breaks that separate it from the
            ' signature and disclaimer block.
            workStr = workstr2 & vbNewLine & vbNewLine & Await SignatureSlipFooter()
            '
            Return workStr
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    '
    Private Shared Async Function SignatureSlipHeader() As Task(Of String)
        Try
            Dim workStr As String = String.Empty
            Dim strKey As String
            Dim locStr As String
            '
            For i As Integer = 1 To 5
                strKey = "TicketTextTopLine" & CStr(i)
                locStr = Trim(Await Utilities.MiscUtilities.GetString(strKey, ""))
                If Len(locStr) > 0 Then
                    workStr = workStr & CenterRcptLine(locStr)
                End If
            Next i
            '
            Return workStr
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    '
    Private Shared Async Function SignatureSlipFooter() As Task(Of String)
        Try
            Dim workStr As String = String.Empty
            Dim strKey As String
            Dim locStr As String
            '
            For i As Integer = 1 To 5
                ' Mirrors the header loop with the TicketTextBottomLine1 through
                ' TicketTextBottomLine5 settings. Blank ones are skipped, so a footer with no
                ' configured lines adds nothing.
                strKey = "TicketTextBottomLine" & CStr(i)
                locStr = Trim(Await Utilities.MiscUtilities.GetString(strKey, ""))
                If Len(locStr) > 0 Then
                    workStr = workStr & CenterRcptLine(locStr)
                End If
            Next i
            '
            Return workStr
        Catch ex As Exception
            ' A failure here yields an empty footer, and the caller still returns the rest of the
            ' slip.
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
End Class
