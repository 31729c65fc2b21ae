' Formats a single item, note or modifier line for a prep printer. It cleans the name, turns some
' fractional quantities into fractions, prefixes items with "(qty) " and indents modifiers. The
' text is then wrapped in the printer type's alignment, size and optional red-ink codes, and all
' of them are restored afterwards. PrintPrepTickets calls it once for each item, item note and
' modifier.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Namespace Devices.Printers.PrepTicketServer
    Partial Public Class PrepTicketServer
        Private Shared Function PrintRemoteMenuItem(itemQty As String, itemName As String, isModifier As Boolean, prepPrinterId As Integer, prepPrinterSettings As PrepPrinterSettings) As String
            Try

                Dim returnString = String.Empty

                ' When no device setting matches, reading PrinterType below throws, and the Catch
                ' returns an empty line.
                Dim prepPrinterDeviceSetting = prepPrinterSettings.PrepPrinterDeviceSettings.Where(Function(x) x.PrepPrinterId = prepPrinterId).FirstOrDefault

                ' Special characters are cleaned first, then the middle dot is removed and the
                ' half sign becomes "1/2", because the printers are sent plain text.
                itemName = mMiscFunctions.CleanSpecialChars(itemName)
                itemName = itemName.Replace("·", String.Empty)
                itemName = itemName.Replace("½", "1/2")

                ' CDbl throws on non-numeric text, which ends in the Catch. Only the exact values
                ' 0.25, 0.33, 0.5 and 0.2 are rewritten, e.g. "0.5" becomes "1/2", while "0.75"
                ' stays as it is.
                If CDbl(itemQty) < 1 Then
                    Select Case CDbl(itemQty)
                        Case 0.25
                            itemQty = "1/4"
                        Case 0.33
                            itemQty = "1/3"
                        Case 0.5
                            itemQty = "1/2"
                        Case 0.2
                            itemQty = "1/5"
                    End Select
                End If

                'Clean * for beo items
                itemName = itemName.Replace("*", String.Empty)

                ' In ESC/POS, ESC a 0 selects left alignment and ESC r 1 / ESC r 0 switch to the
                ' second (red) colour and back.
                If prepPrinterDeviceSetting.PrinterType = ePrinterDeviceType.Standard Then
                    'font condensed
                    returnString &= ChrW(27) & "a" & ChrW(0)
                    'If optional has red type font start
                    If isModifier Then
                        If prepPrinterSettings.PrintOptionalRed Then returnString &= ChrW(27) & "r" & ChrW(1)
                        'format option here
                        itemName = itemName.Replace("- ", String.Empty)
                        ' Modifiers lose any "- " and get a four-space indent, and they never show
                        ' a quantity.
                        itemName = "    " & itemName
                    Else
                        itemName = "(" & itemQty & ") " & itemName
                        If prepPrinterSettings.PrintMenuItemRed Then returnString &= ChrW(27) & "r" & ChrW(1)
                    End If

                    ' ESC ! sets the print mode; the FontSize text from the setting is converted
                    ' to the mode byte, e.g. "56" gives character 56.
                    returnString &= ChrW(27) & "!" & ChrW(PrepTicketFontSize(prepPrinterDeviceSetting))
                    returnString &= itemName
                    returnString &= ChrW(10)
                    'Font normal
                    returnString &= ChrW(27) & "!" & ChrW(PrepTicketFontSizeReset(prepPrinterDeviceSetting))
                    ' Colour is reset under the same condition that turned it on, so red never
                    ' carries into the next line.
                    If isModifier And prepPrinterSettings.PrintOptionalRed Then returnString &= ChrW(27) & "r" & ChrW(0)
                    If Not isModifier And prepPrinterSettings.PrintMenuItemRed Then returnString &= ChrW(27) & "r" & ChrW(0)
                Else
                    'font condensed
                    returnString &= ChrW(27) & ChrW(29) & "a" & ChrW(48)
                    'If optional has red type font start
                    If isModifier Then
                        If prepPrinterSettings.PrintOptionalRed Then returnString &= ChrW(27) & "4"
                        'format option here
                        itemName = itemName.Replace("- ", String.Empty)
                        itemName = "    " & itemName
                    Else
                        itemName = "(" & itemQty & ") " & itemName
                        If prepPrinterSettings.PrintMenuItemRed Then returnString &= ChrW(27) & "4"
                    End If

                    ' For this type PrepTicketFontSize already returns the complete size sequence,
                    ' so it is appended as it is.
                    returnString &= PrepTicketFontSize(prepPrinterDeviceSetting)
                    returnString &= itemName
                    returnString &= ChrW(10)
                    'Font normal
                    returnString &= PrepTicketFontSizeReset(prepPrinterDeviceSetting)
                    ' ESC 5 is paired with the ESC 4 written above under the same flag, and ends
                    ' the coloured text.
                    If isModifier And prepPrinterSettings.PrintOptionalRed Then returnString &= ChrW(27) & "5"
                    If Not isModifier And prepPrinterSettings.PrintMenuItemRed Then returnString &= ChrW(27) & "5"
                End If

                Return returnString
            Catch ex As Exception
                ' Logged, and the line is left out of the ticket.
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

    End Class
End Namespace
