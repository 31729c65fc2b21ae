' Recognizes and decodes random-weight barcodes, which carry a prefix, an item number (PLU) and a
' price divided by 100. The field widths come from a format code 0 to 5. Prefix code 0 means "2"
' and 1 means "02"; any other code gives an empty prefix of length 0. IsRandomWeightBarcode checks
' the prefix and length, RandomWeightPlu and RandomWeightPrice slice the same string using the
' prefix length, and RandomWeightFormatCaption shows the matching digit pattern.
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace Utilities
    Partial Public Class MiscUtilities
        ''' <summary>
        ''' The first test is only a quick filter. The real check compares the start of the barcode
        ''' with the configured prefix and requires 12 characters for the one-digit prefix and 13
        ''' for the two-digit one. Any other prefix code gives an empty prefix, so only the quick
        ''' filter and a length of 13 apply.
        ''' </summary>
        Public Shared Function IsRandomWeightBarcode(strBarcode As String, randomWeightBarcodePrefix As Integer) As Boolean
            Try
                ' Exit if this is not a random weight item
                ' Checking for a leading 2 or second digit 2 allows the user to change the prefix to 02 without opening the form
                If Left(strBarcode, 1) <> "2" And Mid(strBarcode, 2, 1) <> "2" Then Return False

                Dim Prefix As String = RandomWeightPrefix(randomWeightBarcodePrefix)
                Dim idxMax = Len(Prefix)

                Dim correctLength As Integer
                If (idxMax = 1) Then
                    correctLength = 12
                Else
                    correctLength = 13
                End If

                IsRandomWeightBarcode = ((Left(strBarcode, idxMax) = Prefix) And Len(strBarcode) = correctLength)

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "IsRandomWeightBarcode")
                Return False
            End Try
        End Function
        Private Shared Function RandomWeightPrefix(randomWeightBarcodePrefix As Integer) As String
            Try
                Dim prefix As String = String.Empty
                Select Case randomWeightBarcodePrefix
                    Case 0
                        prefix = "2"
                    Case 1
                        prefix = "02"
                End Select
                Return prefix
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "RandomWeightPrefix")
                Return "2"
            End Try
        End Function
        ''' <summary>
        ''' Must stay in step with RandomWeightPrefix: for each code it returns the length of that
        ''' prefix text.
        ''' </summary>
        Private Shared Function RandomWeightPrefixLength(randomWeightBarcodePrefix As Integer) As Integer
            Try
                Dim length As Integer = 0
                Select Case randomWeightBarcodePrefix
                    Case 0
                        length = 1
                    Case 1
                        length = 2
                End Select
                Return length
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "RandomWeightPrefixLength")
                Return 1
            End Try
        End Function
        ''' <summary>
        ''' Reads the item number right after the prefix. Formats 0 and 3 take 5 digits, 1 and 4
        ''' take 4, 2 takes 6, and 5 takes 3. For example, "212345006993" with prefix code 0 and
        ''' format 0 reads characters 2 to 6 and gives 12345. Non-digits make CInt throw, which
        ''' returns 0; an unknown format also gives 0.
        ''' </summary>
        Public Shared Function RandomWeightPlu(randomWeightBarcode As String, randomWeightBarcodeFormat As Integer, randomWeightBarcodePrefix As Integer) As Integer
            Try
                Dim plu As Integer = 0
                Select Case randomWeightBarcodeFormat
                    Case 0
                        plu = CInt(Mid(randomWeightBarcode, RandomWeightPrefixLength(randomWeightBarcodePrefix) + 1, 5))
                    Case 1
                        plu = CInt(Mid(randomWeightBarcode, RandomWeightPrefixLength(randomWeightBarcodePrefix) + 1, 4))
                    Case 2
                        plu = CInt(Mid(randomWeightBarcode, RandomWeightPrefixLength(randomWeightBarcodePrefix) + 1, 6))
                    Case 3
                        plu = CInt(Mid(randomWeightBarcode, RandomWeightPrefixLength(randomWeightBarcodePrefix) + 1, 5))
                    Case 4
                        plu = CInt(Mid(randomWeightBarcode, RandomWeightPrefixLength(randomWeightBarcodePrefix) + 1, 4))
                    Case 5
                        plu = CInt(Mid(randomWeightBarcode, RandomWeightPrefixLength(randomWeightBarcodePrefix) + 1, 3))
                End Select
                Return plu
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "RandomWeightPlu")
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' The price field starts after the prefix and the item number. Formats 0 and 1 also skip
        ''' one more digit. With "212345006993", prefix code 0 and format 0, the start is 1+1+5+1 =
        ''' 8, the four digits are "0699", and the price is 6.99. Format 3 on the same barcode reads
        ''' "00699" from position 7, also 6.99.
        ''' </summary>
        Public Shared Function RandomWeightPrice(randomWeightBarcode As String, randomWeightBarcodeFormat As Integer, randomWeightBarcodePrefix As Integer) As Double
            Try
                Dim price As Double = 0.0
                Dim barcodeLength = 0

                Select Case randomWeightBarcodeFormat
                    Case 0
                        price = CDbl(Mid(randomWeightBarcode, RandomWeightPrefixLength(randomWeightBarcodePrefix) + 1 + 5 + 1, 4)) / 100
                    Case 1
                        barcodeLength = Len(randomWeightBarcode)
                        price = CDbl(Mid(randomWeightBarcode, RandomWeightPrefixLength(randomWeightBarcodePrefix) + 1 + 4 + 1, 5)) / 100
                    Case 2
                        price = CDbl(Mid(randomWeightBarcode, RandomWeightPrefixLength(randomWeightBarcodePrefix) + 1 + 6, 4)) / 100
                    Case 3
                        price = CDbl(Mid(randomWeightBarcode, RandomWeightPrefixLength(randomWeightBarcodePrefix) + 1 + 5, 5)) / 100
                    Case 4
                        price = CDbl(Mid(randomWeightBarcode, RandomWeightPrefixLength(randomWeightBarcodePrefix) + 1 + 4, 6)) / 100
                    Case 5
                        price = CDbl(Mid(randomWeightBarcode, RandomWeightPrefixLength(randomWeightBarcodePrefix) + 1 + 3, 7)) / 100
                End Select

                Return price
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "RandomWeightPrice")
                Return 0.0
            End Try
        End Function
        Public Shared Function RandomWeightFormatCaption(randomWeightBarcodeFormat As Integer, randomWeightBarcodePrefix As Integer) As String
            Try
                Dim caption As String = String.Empty
                Select Case randomWeightBarcodeFormat
                    Case 0
                        caption = randomWeightBarcodePrefix.ToString & "IIIIISPPPPC"
                    Case 1
                        caption = randomWeightBarcodePrefix.ToString & "IIIISPPPPPC"
                    Case 2
                        caption = randomWeightBarcodePrefix.ToString & "IIIIIIPPPPC"
                    Case 3
                        caption = randomWeightBarcodePrefix.ToString & "IIIIIPPPPPC"
                    Case 4
                        caption = randomWeightBarcodePrefix.ToString & "IIIIPPPPPPC"
                    Case 5
                        caption = randomWeightBarcodePrefix.ToString & "IIIPPPPPPPC"
                End Select
                Return caption
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "RandomWeightFormatCaption")
                Return String.Empty
            End Try
        End Function
        Public Shared Function UpcEtoA(UpcE As String) As String
        End Function
    End Class

End Namespace
