' Builds the currency symbol text sent to the receipt printer. When the CurrencySymbolOverride
' registry value under Peripherals\ReceiptPrinter is "1", the output is an escape sequence that
' switches the printer's character table to a configured code page, prints one configured
' character code and switches back. Otherwise the symbol comes from the current culture's currency
' format, with £, ¥ and € remapped. Every setting is re-read from the registry on each call, and
' every method logs its exceptions and falls back to 0, False or the plain symbol.
Imports LormeTia.Enums
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.VisualBasic.Information
Imports SettingsHelpers.ErrorLog

Public Module mCurrencySymbol

    Private Function CurrencySymbolOverrideAsciiCode() As Integer
        Try

            Dim RetVal As String = String.Empty

            RetVal = SettingsHelpers.RegistryHelpers.RegRead("Peripherals\ReceiptPrinter", "CurrencySymbolAsciiCode")

            ' Non-numeric or missing values give 0; a numeric string outside Integer range makes
            ' CInt throw, which is logged and also gives 0, and a fraction such as "3.6" is
            ' rounded by CInt.
            If IsNumeric(RetVal) Then
                CurrencySymbolOverrideAsciiCode = CInt(RetVal)
            Else
                CurrencySymbolOverrideAsciiCode = 0
            End If

        Catch ex As Exception
            WriteErrorLog(ex)
            CurrencySymbolOverrideAsciiCode = 0
        End Try

    End Function

    Private Function CurrencySymbolOverrideAsianFont() As Boolean
        Try
            Dim RetVal As String = "0"
            ' Read errors are swallowed without logging and leave "0", so an unreadable value
            ' counts as False; only "1", ignoring surrounding spaces, gives True.
            Try
                RetVal = SettingsHelpers.RegistryHelpers.RegRead("Peripherals\ReceiptPrinter", "CurrencySymbolAsianFont")
            Catch
            End Try

            CurrencySymbolOverrideAsianFont = Trim(RetVal) = "1"
        Catch ex As Exception
            WriteErrorLog(ex)
            CurrencySymbolOverrideAsianFont = False
        End Try

    End Function

    Private Function CurrencySymbolOverrideCodePage() As Integer
        Try

            Dim RetVal As String = String.Empty

            RetVal = SettingsHelpers.RegistryHelpers.RegRead("Peripherals\ReceiptPrinter", "CurrencySymbolCodePage")

            If IsNumeric(RetVal) Then
                CurrencySymbolOverrideCodePage = CInt(RetVal)
            Else
                CurrencySymbolOverrideCodePage = 0
            End If

        Catch ex As Exception
            WriteErrorLog(ex)
            CurrencySymbolOverrideCodePage = 0
        End Try

    End Function

    Private Function CurrencySymbolOverrideEnabled() As Boolean
        Try

            ' Unlike the Asian font flag, this value is not trimmed, so only exactly "1" enables
            ' the override.
            Dim RetVal As Boolean = SettingsHelpers.RegistryHelpers.RegRead("Peripherals\ReceiptPrinter", "CurrencySymbolOverride") = "1"

            CurrencySymbolOverrideEnabled = RetVal
        Catch ex As Exception
            WriteErrorLog(ex)
            CurrencySymbolOverrideEnabled = False
        End Try

    End Function

    Public Function GetCurrencySymbol() As String
        Try
            ' Formats zero as currency and strips digits, dots and commas: "$0.00" gives "$", and
            ' "0,00 €" gives " €", which is trimmed to "€".
            Return Trim(Replace(Replace(Replace(Format(0, "Currency"), ".", String.Empty), "0", String.Empty), ",", String.Empty))
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try

    End Function

    Public Function PrinterCurrencySymbolFormat() As String
        Try

            Dim RetVal As String = String.Empty

            If CurrencySymbolOverrideEnabled() Then
                ' Bicolor printers get the two-byte prefix ESC t and every other mode gets ESC GS
                ' t; both take the code page as the next character.
                If ReceiptPrinter.ReceiptPrinterMode = ePrinterMode.Bicolor Then

                    If CurrencySymbolOverrideAsianFont() Then
                        RetVal = RetVal + ChrW(27).ToString + "t" + ChrW(CurrencySymbolOverrideCodePage()).ToString
                        ' ChrW throws for codes outside its range, which sends the call to the
                        ' exception path and returns the plain symbol; a missing setting emits
                        ' character 0.
                        RetVal = RetVal + ChrW(CurrencySymbolOverrideAsciiCode()).ToString 'incremental code
                        RetVal = RetVal + ChrW(27).ToString + "t" + ChrW(TempRoutinesNeedToUpdate.GetPrinterCodePage(True)).ToString 'codepage back to 0
                    Else
                        RetVal = RetVal + ChrW(27).ToString + "t" + ChrW(CurrencySymbolOverrideCodePage()).ToString 'Set codepage
                        RetVal = RetVal + ChrW(CurrencySymbolOverrideAsciiCode()).ToString 'incremental code
                        RetVal = RetVal + ChrW(27).ToString + "t" + ChrW(TempRoutinesNeedToUpdate.GetPrinterCodePage(True)).ToString 'codepage back to 0
                    End If
                Else
                    If CurrencySymbolOverrideAsianFont() Then
                        RetVal = RetVal + ChrW(27) + ChrW(29) + "t" + ChrW(CurrencySymbolOverrideCodePage()).ToString
                        RetVal = RetVal + ChrW(CurrencySymbolOverrideAsciiCode()).ToString 'incremental code
                        RetVal = RetVal + ChrW(27) + ChrW(29) + "t" + ChrW(TempRoutinesNeedToUpdate.GetPrinterCodePage(True)) 'codepage back to 0
                    Else
                        RetVal = RetVal + ChrW(27) + ChrW(29) + "t" + ChrW(CurrencySymbolOverrideCodePage()).ToString 'Set codepage
                        RetVal = RetVal + ChrW(CurrencySymbolOverrideAsciiCode()).ToString 'incremental code
                        RetVal = RetVal + ChrW(27) + ChrW(29) + "t" + ChrW(TempRoutinesNeedToUpdate.GetPrinterCodePage(True)) 'codepage back to 0
                    End If
                End If
            Else
                'special handling for display
                If AscW(GetCurrencySymbol.ToString) = 163 Then '"£"
                    ' The pound and yen symbols are replaced by single character codes instead of
                    ' being sent as Unicode.
                    RetVal = RetVal + ChrW(156)
                ElseIf AscW(GetCurrencySymbol.ToString) = 165 Then '"¥"
                    RetVal = RetVal + ChrW(157)
                ElseIf GetCurrencySymbol() = "€" Then
                    ' The euro uses fixed code page and character values, with the same ESC t
                    ' versus ESC GS t choice as the override path.
                    If ReceiptPrinter.ReceiptPrinterMode = ePrinterMode.Bicolor Then
                        RetVal = RetVal + ChrW(27).ToString + "t" + ChrW(19).ToString 'Set codepage yes I realize this is an odd number but for this printer, it works 
                        RetVal = RetVal + ChrW(213).ToString 'incremental code
                        RetVal = RetVal + ChrW(27).ToString + "t" + ChrW(TempRoutinesNeedToUpdate.GetPrinterCodePage(True)).ToString 'codepage back to 0
                    Else
                        RetVal = RetVal + ChrW(27) + ChrW(29) + "t" + ChrW(4) 'Set codepage yes I realize this is an odd number but for this printer, it works 
                        RetVal = RetVal + ChrW(213) 'incremental code
                        RetVal = RetVal + ChrW(27) + ChrW(29) + "t" + ChrW(TempRoutinesNeedToUpdate.GetPrinterCodePage(True)) 'codepage back to 0
                    End If

                Else
                    ' Any other symbol, such as "$", is passed through unchanged.
                    RetVal = GetCurrencySymbol()
                End If
            End If

            PrinterCurrencySymbolFormat = RetVal
        Catch ex As Exception
            WriteErrorLog(ex)
            ' Reached, for example, when AscW gets an empty symbol or ChrW gets an out-of-range
            ' code; GetCurrencySymbol catches its own errors, so this returns the symbol or an
            ' empty string.
            Return GetCurrencySymbol()
        End Try

    End Function

End Module
