' Turns report text into receipt-printer output. Helpers center, pad and rule lines against the
' receipt width read from ReceiptPrinter, and the header builders join those lines with carriage
' returns. PrintMiniReport normalizes line endings, strips RTF control words through CleanRtf,
' wraps each line in printer alignment commands through PrintReportLine and sends the result to
' receipt printer 1. Every method catches its own exceptions, logs them through ErrorLog and
' returns a fallback instead of throwing. No state is kept between calls.
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Public Class MiniReportFormat

    Public Shared Function CleanRtf(report As String) As String
        Try


            Return report.Replace("a0", String.Empty) _
                     .Replace("a1", String.Empty) _
                     .Replace("\fs20", String.Empty) _
                     .Replace("\fs21", String.Empty) _
                     .Replace("\fs23", String.Empty) _
                     .Replace("\fs26", String.Empty) _
                     .Replace("\'b7", String.Empty) _
                     .Replace("\par", String.Empty) _
                     .Replace("{", String.Empty) _
                     .Replace("\'bc", "1/4") _
                     .Replace("\rtf1", String.Empty) _
                     .Replace("\ansi", String.Empty) _
                     .Replace("\deff0", String.Empty) _
                     .Replace("\fonttbl", String.Empty) _
                     .Replace("\f0", String.Empty) _
                     .Replace("\fnil", String.Empty) _
                     .Replace("\fcharset0 Courier New;", String.Empty) _
                     .Replace("\viewkind4", String.Empty) _
                     .Replace("\uc1d", String.Empty) _
                     .Replace("\lang1033", String.Empty) _
                     .Replace("\b", String.Empty) _
                     .Replace("\fs17", String.Empty) _
                     .Replace("}", String.Empty) _
                     .Replace("\uc1d", String.Empty) _
                     .Replace("\'a8", String.Empty) _
                     .Replace("\'af", String.Empty) _
                     .Replace("\fs14", String.Empty) _
                     .Replace("\fs18", String.Empty) _
                     .Replace("\'a3", ChrW(156)) _
                     .Replace("\'80", String.Empty)
        Catch ex As Exception
            ' A failure, such as a Nothing report, is logged and the input is returned unchanged.
            ErrorLog.WriteErrorLog(ex)
            Return report
        End Try

    End Function
    Private Shared Function PrintReportLine(strText As String, Align As eReceiptLineAlignment) As String
        Try


            Dim buf As String = String.Empty
            Dim cnt As Integer = 0
            ' Short text is right-padded with spaces to exactly 40 characters, for example "TOTAL"
            ' (5) gets 35 spaces; longer text is cut to 40 by Left below.
            If strText.Length < 40 Then
                Dim X As Integer = 40 - strText.Length
                For cnt = 1 To X Step 1
                    strText = strText & " "
                Next
            End If

            ' In mode 1 the alignment value itself is sent as the byte after ESC "a", the line is
            ' sent in bold print mode, and alignment and print mode are reset to 0 after the line
            ' feed so the next line starts from defaults.
            If ReceiptPrinter.ReceiptPrinterMode() = 1 Then
                buf = buf & ChrW(27) & "a" & ChrW(Align)
                buf = buf & ChrW(27) & "!" & ChrW(0)
                buf = buf & ChrW(29) & "b" & ChrW(1)
                buf = buf & ChrW(27) & "E" & ChrW(1)
                buf = buf & Left(strText, 40) & ChrW(10)
                buf = buf & ChrW(27) & "a" & ChrW(0)
                buf = buf & ChrW(27) & "!" & ChrW(0)
            Else


                ' Other modes send the alignment as an ASCII digit, 48 plus the enum value, so
                ' aCenter is sent as "1".
                buf = buf & ChrW(27) & ChrW(29) & "a" & ChrW(48 + Align)
                buf = buf & Left(strText, 40)
                buf = buf & ChrW(10)
                buf = buf & ChrW(27) & ChrW(29) & "a" & ChrW(48)
            End If

            Return buf
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty result means a failing line contributes nothing to the printed report.
            Return String.Empty
        End Try
    End Function

    'public sections
    Public Shared Function SubreportHeader(reportName As String) As String
        Try


            ' The name is truncated at 34 characters but centered against the full receipt width,
            ' between two rules indented by three spaces.
            Dim dash = "   " & RepeatCharacter("-")
            Return dash & Environment.NewLine & CenterLineRpt(reportName, 34) & Environment.NewLine & dash

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return reportName
        End Try
    End Function
    Public Shared Function RepeatCharacter(character As String) As String
        Try


            Dim buf As String = String.Empty
            ' With a receipt line length of 42 the string is repeated 35 times; a length of 7 or
            ' less gives an empty string.
            For cnt As Integer = 1 To ReceiptPrinter.ReceiptLineLength() - 7 Step 1
                buf += character
            Next
            Return buf


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ""
        End Try
    End Function
    Public Shared Function CenterLine(text As String) As String

        Try
            ' The loop bound is computed once, before any spaces are added, so "ABCD" gets 16
            ' leading spaces and a 5-character text gets 15 (15.5 rounds down through the loop
            ' test). Text of 36 or more characters is left as is.
            For cnt As Double = 1 To (36 - Len(text)) / 2 Step 1
                text = " " & text
            Next
            For cnt As Double = 1 To (36 - Len(text)) / 2 Step 1
            Next
            Return text
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return text
        End Try
    End Function

    Public Shared Function CenterLineRpt(strLine As String, Optional ByVal lineLength As Integer = 40) As String
        Try
            Dim cnt As Integer = 0
            Dim adj As Integer = 1
            ' Text longer than lineLength minus one is cut to lineLength characters.
            If (Len(strLine) + adj) > lineLength Then
                strLine = Left(strLine, lineLength)
            End If
            ' Padding is taken from the receipt width, not lineLength, and Math.Round rounds
            ' midpoints to even: with width 42, a 5-character line gives 17.5 and 18 spaces. A
            ' negative count adds nothing.
            For cnt = 1 To CInt(Math.Round((ReceiptPrinter.ReceiptLineLength() - 1 - Len(strLine) - (adj)) / 2, 0)) Step 1
                strLine = " " & strLine
            Next

            Return strLine
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty

        End Try
    End Function
    Public Shared Function DashedLineRpt() As String
        Try


            ' The 36 dots stay under the 40-character limit, so they are only centered, never
            ' truncated.
            Dim text As String = "...................................."
            Return CenterLineRpt(text)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    Public Shared Function ExpandLineRpt(strLineLeft As String, strLineRight As String) As String
        Try


            Dim cnt As Integer
            Dim adj As Integer
            ' adj is never assigned and stays 0, so the left text is padded until the pair fills
            ' the width minus 4: width 42 with "Total" and "12.50" adds 28 spaces. Too-long pairs
            ' are joined with no space.
            For cnt = 1 To ReceiptPrinter.ReceiptLineLength() - 4 - Len(strLineLeft + strLineRight) - adj Step 1
                strLineLeft = strLineLeft & " "
            Next
            Return strLineLeft & strLineRight
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ""
        End Try
    End Function

    Public Shared Function BusinessInfo(header As LormeTia.MiniReportHeaderText) As String
        Try


            Dim buf As String = String.Empty
            Dim cityLine As String = String.Empty


            ' Len returns 0 for Nothing, so missing fields are skipped like empty ones.
            If Len(header.BusinessName) > 0 Then
                buf = CenterLineRpt(header.BusinessName)
            End If


            If Len(header.BusinessAddress) > 0 Then
                buf = buf & ControlChars.Cr & CenterLineRpt(header.BusinessAddress)
            End If

            If Len(header.BusinessAddressLine2) > 0 Then
                buf = buf & ControlChars.Cr & CenterLineRpt(header.BusinessAddressLine2)
            End If

            ' The city line is built as "City, Region Postal"; if the city is empty it starts with
            ' ", ".
            If Len(header.BusinessCity) > 0 Then
                cityLine += header.BusinessCity
            End If

            If Len(header.BusinessRegion) > 0 Then
                cityLine += ", " & header.BusinessRegion
            End If

            If Len(header.BusinessPostalCode) > 0 Then
                cityLine += " " & header.BusinessPostalCode
            End If

            If Len(cityLine) > 0 Then
                buf = buf & ControlChars.Cr & CenterLineRpt(cityLine)
            End If

            If Len(header.BusinessTelephone) > 0 Then
                buf = buf & ControlChars.Cr & CenterLineRpt(header.BusinessTelephone)
            End If

            ' Carriage returns separate the lines because PrintMiniReport splits on Chr(13). When
            ' the business name is empty, the first appended field brings its own Cr, giving an
            ' extra blank line at the top.
            Return ControlChars.Cr & buf

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Builds the same business block as BusinessInfo, then, only when a report name is given, a
    ''' titled section.
    ''' </summary>
    Public Shared Function MiniReportHeader(header As LormeTia.MiniReportHeaderText, Optional ByVal reportName As String = "", Optional ByVal line2 As String = "") As String
        Try


            Dim buf As String = String.Empty
            Dim cityLine As String = String.Empty


            If Len(header.BusinessName) > 0 Then
                buf = CenterLineRpt(header.BusinessName)
            End If


            If Len(header.BusinessAddress) > 0 Then
                buf = buf & ControlChars.Cr & CenterLineRpt(header.BusinessAddress)
            End If

            If Len(header.BusinessAddressLine2) > 0 Then
                buf = buf & ControlChars.Cr & CenterLineRpt(header.BusinessAddressLine2)
            End If

            If Len(header.BusinessCity) > 0 Then
                cityLine += header.BusinessCity
            End If

            If Len(header.BusinessRegion) > 0 Then
                cityLine += ", " & header.BusinessRegion
            End If

            If Len(header.BusinessPostalCode) > 0 Then
                cityLine += " " & header.BusinessPostalCode
            End If

            If Len(cityLine) > 0 Then
                buf = buf & ControlChars.Cr & CenterLineRpt(cityLine)
            End If

            If Len(header.BusinessTelephone) > 0 Then
                buf = buf & ControlChars.Cr & CenterLineRpt(header.BusinessTelephone)
            End If
            If reportName <> String.Empty Then
                buf = buf & ControlChars.Cr & "   " & RepeatCharacter("-")


                buf = buf & ControlChars.Cr & CenterLineRpt(reportName)
                ' line2 is printed only inside the report-name section; without a report name it
                ' is ignored.
                If line2 <> String.Empty AndAlso Len(line2) > 0 Then
                    buf = buf & ControlChars.Cr & CenterLineRpt(line2)
                End If
                ' The timestamp uses the current culture's default date and time format.
                buf = buf & ControlChars.Cr & CenterLineRpt(Now.ToString)
                buf = buf & ControlChars.Cr & "   " & RepeatCharacter("-")

            End If

            Return ControlChars.Cr & buf

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ""
        End Try
    End Function

    Public Shared Sub PrintMiniReport(report As String, title As String)
        Try


            Dim p As New _printJob
            report = report.Replace(ControlChars.CrLf, ControlChars.Cr)
            report = report.Replace(ControlChars.Lf, ControlChars.Cr)
            ' CRLF must be collapsed before lone LF; in the other order each CRLF would become two
            ' CRs and split into an extra blank line.
            ' The RTF codes are stripped before the printer commands are added, so the cleanup
            ' leaves the command bytes (such as the "a1" of an alignment) as they are.
            report = MiniReportFormat.CleanRtf(report)
            ' Consecutive carriage returns yield empty entries, which PrintReportLine pads to 40
            ' spaces and prints as blank lines.
            Dim lines As String() = report.Split(Chr(13))
            report = String.Empty
            For Each line In lines
                ' Every line is sent centered regardless of any padding the header helpers already
                ' added.
                report += PrintReportLine(line, MiniReportFormat.eReceiptLineAlignment.aCenter)
            Next

            ' The report goes to receipt printer 1 under its title.
            p.SendPrintJob(ReceiptPrinter.GetReceiptPrinterName(1), report, title, False, 1, False)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The values are sent directly as the alignment byte in printer mode 1 and as the digits "0"
    ''' to "2" otherwise.
    ''' </summary>
    Public Enum eReceiptLineAlignment
        aLeft = 0
        aCenter = 1
        aRight = 2
    End Enum
End Class
