Imports Microsoft.VisualBasic.Strings
Imports Microsoft.VisualBasic.Information
Imports SettingsHelpers.ErrorLog

Public Module mSplitString

    Public Function SplitString(tCaption As String) As String
        Try
            Dim nextChar As String
            Dim currentChar As String
            Dim i As Integer
            If tCaption = "SSMA_TimeStamp" Or tCaption = "Sql TimeStamp" Then
                'FIX SSMA_TimeStamp column - Sql TimeStamp misspelled - 4/23/16
                SplitString = "Sql TimeStamp"
                Exit Function
            End If
            SplitString = String.Empty
            If tCaption.EndsWith("Id") Then tCaption = Left(tCaption, Len(tCaption) - 2)
            If InStr(tCaption, "TimeDateStamp") > 0 Then
                tCaption = tCaption.Replace("TimeDateStamp", "Date/Time")
            End If
            For i = 1 To Len(tCaption)
                Const ASCII_ZERO As Integer = 48 'ASCII code of '0': numbers and capital letters run from here up to Z - included at top of loop to allow us to split up a number
                Const ASCII_Capital_A As Integer = 65
                Const ASCII_Capital_Z As Integer = 90
                If (i < Len(tCaption)) Then
                    nextChar = Mid(tCaption, i + 1, 1)
                Else
                    nextChar = "xxx"
                End If
                currentChar = Mid(tCaption, i, 1)
                If (i = 1) Then
                    currentChar = currentChar.ToUpper 'no need to have a space before the first letter
                ElseIf (Asc(currentChar) >= ASCII_ZERO And Asc(currentChar) <= ASCII_Capital_Z) Or IsNumeric(nextChar) Then
                    If IsNumeric(nextChar) And Not (IsNumeric(currentChar)) Then
                        If Asc(currentChar) >= ASCII_Capital_A And Asc(currentChar) <= ASCII_Capital_Z Then
                            SplitString = SplitString & " "
                        End If
                    Else
                        SplitString = SplitString & " "
                        If IsNumeric(currentChar) Then
                            If IsNumeric(Mid(tCaption, i - 1, 1)) Then
                                SplitString = Left(SplitString, Len(SplitString) - 1)
                            End If
                        End If
                    End If
                End If
                SplitString = SplitString & currentChar
            Next i
            SplitString = SplitString.Replace("  ", " ") 'Added for future use.  SQL Loader (306+)can analyze table/column names for reporting by converting your Sql Server table names to descriptive names.  For example... tblReceiptLines will become Receipt Lines.  Column names will also be changed accordingly.  Just call this function with the table name, or columnname to receive descriptive names internally.  
            'SQL Loader cleanup code - 10/13/11
            SplitString = SplitString.Replace("U P C", "UPC")
            SplitString = SplitString.Replace("U R L", "URL")
            SplitString = SplitString.Replace("P L U", "PLU")
            SplitString = SplitString.Replace("S K U", "SKU")
            SplitString = SplitString.Replace("Q T Y", "QTY")
            SplitString = SplitString.Replace("N C F", "NCF")
            SplitString = SplitString.Replace("S Q L", "Sql")
            SplitString = SplitString.Replace("S M S", "SMS")
            SplitString = SplitString.Replace("S S L", "SSL")
            SplitString = SplitString.Replace("P M S", "PMS")
            SplitString = SplitString.Replace("V A T", "VAT")
            'SQL Loader cleanup code for any columns ending in ID (addressbookid is an example)
            If Right(SplitString, 3) = "I D" Then
                SplitString = SplitString.Replace("I D", "ID")
            End If
        Catch ex As Exception
            WriteErrorLog(ex)
            Return tCaption
        End Try

    End Function

End Module
