' Builds receipt fragments as strings of ESC/POS-style escape sequences plus text: a store name
' line, a dashed rule, a right-aligned total line and tip suggestion lines. Each public function
' asks ReceiptPrinterMode for the configured printer and emits one of two command sets. The POSBOX
' branch sets justification and print mode before the text and resets them after it, while the
' other branch mostly starts with an ESC GS a sequence. Line widths come from ReceiptLineLength,
' and amounts are shown with the culture's currency symbol replaced by
' mCurrencySymbol.PrinterCurrencySymbolFormat. Each public function logs any exception through
' ErrorLog and returns an empty string, so callers can concatenate results without checking for
' failure.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class ReceiptPrinter


    ''' <summary>
    ''' Returns the store name as one line. Both branches keep only the first 42 characters, so a
    ''' 50-character name prints 42 of them. The POSBOX branch also centers the name, trims its
    ''' spaces and turns on emphasis.
    ''' </summary>
    Public Shared Function PrintStoreInfo(stringToPrint As String) As String

        Try

            Dim retStringNormal As String = String.Empty
            ' ReceiptPrinterMode reads the registry on every call, so each fragment follows the
            ' printer type configured at the moment it is built.
            If ReceiptPrinterMode() = Enums.ePrinterMode.PRINTER_MODE_POSBOX Then
                ' POSBOX CAST TO THE RECEIPT PRINTER IS CONNECTED TO
                retStringNormal = ChrW(27) + "a" + ChrW(1) 'sets justification to center with 1  
                ' ESC ! 0 clears the print mode before GS b 1 and ESC E 1 turn on smoothing and
                ' emphasis for the name.
                retStringNormal &= ChrW(27) & "!" & ChrW(0)
                retStringNormal &= ChrW(29) & "b" & ChrW(1)
                retStringNormal &= ChrW(27) & "E" & ChrW(1)

                retStringNormal &= Trim(Left(stringToPrint, 42)) & ChrW(10) ' Shop name 

                ' Puts justification and print mode back to their defaults so the text that
                ' follows is not centered.
                retStringNormal &= ChrW(27) & "a" + ChrW(0) 'sets justification back to left with 0
                retStringNormal &= ChrW(27) & "!" & ChrW(0)
            Else
                ' EPSON CUT PAPER
                retStringNormal = ChrW(27) & ChrW(29) + "a" + ChrW(49) + ""
                retStringNormal &= Left(stringToPrint, 42)
                retStringNormal &= ChrW(10)
                ' Closes the other branch with the same ESC GS a command, using 48 where the
                ' opening used 49.
                retStringNormal &= ChrW(27) & ChrW(29) + "a" + ChrW(48) + ""

            End If

            Return retStringNormal

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds a rule of ReceiptLineLength() + 1 repeated characters. With ReceiptLineLength
    ''' returning 44, the rule is 45 characters, one wider than the lines PrintTotals pads.
    ''' </summary>
    Public Shared Function SingleUnderline() As String

        Try

            Dim retStringNormal As String = String.Empty
            If ReceiptPrinterMode() = Enums.ePrinterMode.PRINTER_MODE_POSBOX Then
                ' POSBOX CAST TO THE RECEIPT PRINTER IS CONNECTED TO
                retStringNormal &= ChrW(27) + "a" + ChrW(2)
                retStringNormal &= ChrW(27) & "!" & ChrW(2)
                retStringNormal &= ChrW(29) & "b" & ChrW(1)
                retStringNormal &= ChrW(27) & "E" & ChrW(1)

                ' For bounds are inclusive, so 1 To 45 appends 45 characters.
                For i As Integer = 1 To ReceiptLineLength() + 1
                    retStringNormal &= ChrW(45) ' UNDERLINE 
                Next i

                ' Resets the print mode and justification after the rule so later fragments start
                ' from the defaults.
                retStringNormal &= ChrW(27) & "!" & ChrW(0)
                retStringNormal &= ChrW(27) & "d" & ChrW(0)
                retStringNormal &= ChrW(27) & "a" + ChrW(0) 'sets justification back to left with 0
            Else
                ' EPSON CUT PAPER
                retStringNormal = ChrW(27) & ChrW(29) + "a" + ChrW(49) + ""
                For i As Integer = 1 To ReceiptLineLength() + 1 Step 1
                    retStringNormal &= ChrW(45) ' UNDERLINE 
                Next i
            End If
            Return retStringNormal

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds one right-aligned caption-and-amount line, such as the caption, a colon, spaces and
    ''' the amount, padded to ReceiptLineLength characters. When the bill is split evenly, the
    ''' amount printed is one share.
    ''' </summary>
    Public Shared Function PrintTotals(textCaption As String, total As Double, info As CustomerReceiptInfo) As String

        Try

            Dim retStringNormal As String = String.Empty
            Dim i As Integer = 0
            Dim lenght As Integer = 0
            Dim blankstring As String = String.Empty
            Dim totalstring As String = String.Empty

            ' ToCurrencyString rounds through the culture's currency format. Removing the symbol
            ' and assigning the text back to the Double parameter turns it into a number again, so
            ' 12.346 comes back as 12.35 under a two-decimal currency.
            total = ToCurrencyString(total).Replace(mCurrencySymbol.GetCurrencySymbol(), String.Empty)

            ' The split is applied after rounding: 30 with SplitEvenCount 3 gives 10. Counts of 0
            ' or 1 leave the total unchanged.
            total = If(info.SplitEvenCount > 1, total / info.SplitEvenCount, total)

            ' This will stop total numbers from shifting if we have something more than 9 total 
            Dim valueFormat As String = String.Empty
            ' The pad after the colon shrinks as the amount gains digits, so amounts keep a
            ' similar column: 5.00 gets seven spaces, 250.00 five and 12000 three. Negative
            ' amounts fall into the first band.
            If total < 10 Then
                valueFormat = "       "
            ElseIf total < 100 Then
                valueFormat = "      "
            ElseIf total < 1000 Then
                valueFormat = "     "
            ElseIf total < 10000 Then
                valueFormat = "    "
            ElseIf total < 1000000 Then
                valueFormat = "   "
            Else
                valueFormat = "  "
            End If

            totalstring = Trim(textCaption) & ":" + valueFormat
            ' Measures caption, colon, pad and the amount formatted with the printer's currency
            ' symbol. This is the same text the finished line prints.
            lenght = Len(totalstring.ToString & Replace(FormatCurrency(total), mCurrencySymbol.GetCurrencySymbol(), mCurrencySymbol.PrinterCurrencySymbolFormat))

            ' Need to know how much the total number of spaces will we need for the whole receipt
            Dim blanklenght As Integer = ReceiptLineLength() - lenght

            ' Creating blank spaces variable
            For i = 1 To blanklenght
                ' Prepending (44 minus that length) spaces right-aligns the line. For caption
                ' "Total" and 25.50, "Total:" plus six spaces is 12 characters; if the formatted
                ' amount is 6 characters, the text is 18 long and 26 spaces are added. When the
                ' text is longer than the line, the loop does not run.
                totalstring = " " & totalstring.ToString
            Next

            Dim blanklenght2 As Integer = ReceiptLineLength() - Len(totalstring.ToString + ":   " & Replace(FormatCurrency(total), mCurrencySymbol.GetCurrencySymbol(), mCurrencySymbol.PrinterCurrencySymbolFormat))
            For i = 1 To blanklenght2
                blankstring += " "
            Next
            ' POSBOX sets print mode 14, smoothing, emphasis and right justification before the
            ' line, then turns each back off so later fragments print normally.
            If ReceiptPrinterMode() = Enums.ePrinterMode.PRINTER_MODE_POSBOX Then
                ' POSBOX CAST TO THE RECEIPT PRINTER IS CONNECTED TO
                retStringNormal &= ChrW(27) & "!" & ChrW(14)

                retStringNormal &= ChrW(29) & "b" & ChrW(1)
                retStringNormal &= ChrW(27) & "E" & ChrW(1)
                retStringNormal &= ChrW(27) & "a" + ChrW(2)

                retStringNormal &= totalstring.ToString & Replace(FormatCurrency(total), mCurrencySymbol.GetCurrencySymbol(), mCurrencySymbol.PrinterCurrencySymbolFormat) & ChrW(10)
                retStringNormal &= ChrW(29) & "b" & ChrW(0)
                retStringNormal &= ChrW(27) & "E" & ChrW(0)
                retStringNormal &= ChrW(27) & "a" + ChrW(0) 'sets justification back to left with 0
                retStringNormal &= ChrW(27) & "!" & ChrW(0)
            Else
                ' EPSON CUT PAPER
                retStringNormal &= ChrW(27) & ChrW(29) + "a" + ChrW(49) + ""
                ' The other branch prints the same text between ESC GS a sequences with 49 and
                ' with 0.
                retStringNormal &= totalstring.ToString & Replace(FormatCurrency(total), mCurrencySymbol.GetCurrencySymbol(), mCurrencySymbol.PrinterCurrencySymbolFormat) & ChrW(10)
                retStringNormal &= ChrW(27) & ChrW(29) + "a" + ChrW(0) + ""
            End If

            Return retStringNormal

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Formats with the current culture's "C" format and rewrites a parenthesized negative such as
    ''' "($5.00)" as "-$5.00", keeping the symbol. On an exception it logs and returns the amount
    ''' itself, implicitly converted to text.
    ''' </summary>
    Private Shared Function ToCurrencyString(amount As Decimal) As String

        Try
            Dim formatedString As String = amount.ToString("C")
            If (formatedString.StartsWith("(") AndAlso formatedString.EndsWith(")")) = True Then
                formatedString = "-" + formatedString.Substring(1, formatedString.Length - 2)
            End If
            Return formatedString

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return amount

        End Try

    End Function

    ''' <summary>
    ''' Builds up to five tip lines, one for each rate above zero. Each line shows the rate followed
    ''' by the tip amount padded to a ten-character column. The total is first divided by
    ''' SplitEvenCount when that count is above 1, and the result ends with one line feed, which is
    ''' the whole result when no rate is set.
    ''' </summary>
    Public Shared Function GratuitySuggestions(totalAmount As Double, info As CustomerReceiptInfo) As String

        Try
            Dim retStringNormal As String = String.Empty
            ' Variables ....
            Dim blankstring As String = String.Empty
            Dim percentString As String = String.Empty
            Dim currencysymbolblankstring As String = String.Empty

            'Defining the usual gratuity percentages
            Dim tipForLessThan30 As Double = 0.0
            Dim tipForLessThan50 As Double = 0.0
            Dim tipForMoreThan50 As Double = 0.0

            'User Defined Tipping Amounts
            Dim tipCustom1 As Double = 0
            Dim tipCustom2 As Double = 0
            Dim tipCustom3 As Double = 0

            'Defining amount for the tip
            Dim tipFortempAmt30 As Double = 0.0
            Dim tipFortempAmt50 As Double = 0.0
            Dim tempAmt50plus As Double = 0.0
            Dim tipCustom1Amt As Double = 0.0
            Dim tipCustom2Amt As Double = 0.0
            Dim tipCustom3Amt As Double = 0.0

            Dim total As Double = 0.0
            Dim currencySymbol As String = String.Empty
            Dim j As Integer = 0
            ' Checking for the split even count
            totalAmount = If(info.SplitEvenCount > 1, totalAmount / info.SplitEvenCount, totalAmount)

            ' Less than 30$
            If tipForLessThan30 > 0 Then
                ' Rates are percentages: 18 on a 50.00 total gives 18 × 50 × 0.01 = 9.00.
                tipFortempAmt30 = (tipForLessThan30 * totalAmount) * 0.01
                currencySymbol = mCurrencySymbol.PrinterCurrencySymbolFormat().ToString & FormatNumber(tipFortempAmt30, 2)
                ' The printed amount comes from the culture's currency format with its symbol
                ' swapped for the printer's form. This value replaces the one built on the line
                ' above.
                currencySymbol = tipFortempAmt30.ToString("C").Replace(mCurrencySymbol.GetCurrencySymbol(), mCurrencySymbol.PrinterCurrencySymbolFormat())
                ' Now for the currency symbol blanks to keep everything in the same spaces
                currencysymbolblankstring = String.Empty
                ' Left-pads the amount to ten characters, so a five-character amount gets five
                ' spaces. Amounts of ten characters or more get none, because the loop does not
                ' run.
                Dim l As Integer = 10 - Len(currencySymbol)
                For j = 1 To l
                    currencysymbolblankstring &= " "
                Next
                ' POSBOX prints each tier centered in print mode 14 and resets both afterwards.
                ' This first tier also adds a line holding blankstring, which stays empty here.
                If ReceiptPrinterMode() = Enums.ePrinterMode.PRINTER_MODE_POSBOX Then

                    retStringNormal &= ChrW(27) & "a" + ChrW(1) 'sets justification to center with 1
                    retStringNormal &= ChrW(27) & "!" & ChrW(14)
                    retStringNormal &= ChrW(10) & blankstring
                    ' Each tier starts with a line feed so it begins a new line. The rate is
                    ' concatenated as a plain number, followed by percentString, which stays
                    ' empty.
                    retStringNormal &= ChrW(10) & tipForLessThan30 & percentString.ToString & currencysymbolblankstring & currencySymbol

                    retStringNormal &= ChrW(27) & "a" + ChrW(0) 'sets justification back to left with 0
                    retStringNormal &= ChrW(27) & "!" & ChrW(0)
                Else
                    ' EPSON 
                    retStringNormal &= ChrW(27) & ChrW(29) + "a" + ChrW(49) + ""
                    ' In the other mode, only this first tier emits the ESC GS a prefix; the later
                    ' tiers append their text only.
                    retStringNormal &= ChrW(10) & blankstring
                    retStringNormal &= ChrW(10) & tipForLessThan30 & percentString.ToString & currencysymbolblankstring & currencySymbol
                End If
            End If

            ' More than 30$ and less than 50$
            If tipForLessThan50 > 0 Then
                ' Same formula as the first tier, with CDbl conversions that leave the Double
                ' values unchanged.
                tipFortempAmt50 = CDbl(tipForLessThan50) * CDbl(totalAmount) * 0.01
                currencySymbol = mCurrencySymbol.PrinterCurrencySymbolFormat().ToString & FormatNumber(tipFortempAmt50, 2)
                currencySymbol = tipFortempAmt50.ToString("C").Replace(mCurrencySymbol.GetCurrencySymbol(), mCurrencySymbol.PrinterCurrencySymbolFormat())
                currencysymbolblankstring = String.Empty
                Dim l As Integer = 10 - Len(currencySymbol)
                For j = 1 To l
                    currencysymbolblankstring &= " "
                Next
                If ReceiptPrinterMode() = Enums.ePrinterMode.PRINTER_MODE_POSBOX Then

                    retStringNormal &= ChrW(27) & "a" + ChrW(1) 'sets justification to center with 1
                    retStringNormal &= ChrW(27) & "!" & ChrW(14)
                    retStringNormal &= ChrW(10) & tipForLessThan50 & percentString.ToString & currencysymbolblankstring & currencySymbol
                    retStringNormal &= ChrW(27) & "a" + ChrW(0) 'sets justification back to left with 0
                    retStringNormal &= ChrW(27) & "!" & ChrW(0)
                Else
                    'EPSON
                    retStringNormal &= ChrW(10) & tipForLessThan50 & percentString.ToString & currencysymbolblankstring & currencySymbol

                End If
            End If
            ' Custom tipping 1
            If tipCustom1 > 0 Then
                ' Custom tiers repeat the second tier's calculation, ten-character padding and
                ' per-mode output, each with its own rate.
                tipCustom1Amt = CDbl(tipCustom1) * CDbl(totalAmount) * 0.01
                currencySymbol = mCurrencySymbol.PrinterCurrencySymbolFormat().ToString & FormatNumber(tipCustom1Amt, 2)
                currencySymbol = tipCustom1Amt.ToString("C").Replace(mCurrencySymbol.GetCurrencySymbol(), mCurrencySymbol.PrinterCurrencySymbolFormat())
                currencysymbolblankstring = String.Empty
                Dim l As Integer = 10 - Len(currencySymbol)
                For j = 1 To l
                    currencysymbolblankstring &= " "
                Next
                If ReceiptPrinterMode() = Enums.ePrinterMode.PRINTER_MODE_POSBOX Then

                    retStringNormal &= ChrW(27) & "a" + ChrW(1) 'sets justification to center with 1
                    retStringNormal &= ChrW(27) & "!" & ChrW(14)
                    retStringNormal &= ChrW(10) & tipCustom1 & percentString.ToString & currencysymbolblankstring & currencySymbol
                    retStringNormal &= ChrW(27) & "a" + ChrW(0) 'sets justification back to left with 0
                    retStringNormal &= ChrW(27) & "!" & ChrW(0)
                Else
                    'EPSON
                    retStringNormal &= ChrW(10) & tipCustom1 & percentString.ToString & currencysymbolblankstring & currencySymbol
                End If
            End If
            ' Custom tipping 2
            If tipCustom2 > 0 Then
                tipCustom2Amt = CDbl(tipCustom2) * CDbl(totalAmount) * 0.01
                currencySymbol = mCurrencySymbol.PrinterCurrencySymbolFormat().ToString & FormatNumber(tipCustom2Amt, 2)
                currencySymbol = tipCustom2Amt.ToString("C").Replace(mCurrencySymbol.GetCurrencySymbol(), mCurrencySymbol.PrinterCurrencySymbolFormat())
                currencysymbolblankstring = String.Empty
                Dim l As Integer = 10 - Len(currencySymbol)
                For j = 1 To l
                    currencysymbolblankstring &= " "
                Next
                If ReceiptPrinterMode() = Enums.ePrinterMode.PRINTER_MODE_POSBOX Then

                    retStringNormal &= ChrW(27) & "a" + ChrW(1) 'sets justification to center with 1
                    retStringNormal &= ChrW(27) & "!" & ChrW(14)
                    retStringNormal &= ChrW(10) & tipCustom2 & percentString.ToString & currencysymbolblankstring & currencySymbol
                    retStringNormal &= ChrW(27) & "a" + ChrW(0) 'sets justification back to left with 0
                    retStringNormal &= ChrW(27) & "!" & ChrW(0)
                Else
                    'EPSON
                    retStringNormal &= ChrW(10) & tipCustom2 & percentString.ToString & currencysymbolblankstring & currencySymbol
                End If
            End If
            ' Custom tipping 3
            If tipCustom3 > 0 Then
                tipCustom3Amt = CDbl(tipCustom3) * CDbl(totalAmount) * 0.01
                currencySymbol = mCurrencySymbol.PrinterCurrencySymbolFormat().ToString & FormatNumber(tipCustom3Amt, 2)
                currencySymbol = tipCustom3Amt.ToString("C").Replace(mCurrencySymbol.GetCurrencySymbol(), mCurrencySymbol.PrinterCurrencySymbolFormat())
                currencysymbolblankstring = String.Empty

                Dim l As Integer = 10 - Len(currencySymbol)
                For j = 1 To l
                    currencysymbolblankstring &= " "
                Next
                If ReceiptPrinterMode() = Enums.ePrinterMode.PRINTER_MODE_POSBOX Then

                    retStringNormal &= ChrW(27) & "a" + ChrW(1) 'sets justification to center with 1
                    retStringNormal &= ChrW(27) & "!" & ChrW(14)
                    retStringNormal &= ChrW(10) & tipCustom3 & percentString.ToString & currencysymbolblankstring & currencySymbol
                    retStringNormal &= ChrW(27) & "a" + ChrW(0) 'sets justification back to left with 0
                    retStringNormal &= ChrW(27) & "!" & ChrW(0)
                Else
                    'EPSON
                    retStringNormal &= ChrW(10) & tipCustom3 & percentString.ToString & currencysymbolblankstring & currencySymbol
                End If
            End If

            ' Ends the last tier line, or forms the whole result when no rate is above zero.
            retStringNormal &= ChrW(10)
            Return retStringNormal

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

End Class
