' Wraps one trip leg into fixed-width receipt lines. The step id, instructions, distance and
' duration are joined into one string. "^^^^" markers are inserted at word boundaries, and
' continuation lines are indented. The markers are returned in the string instead of newlines.
Imports PosExtensionsStandard
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Module ReceiptFormat


    Function FormatTripLeg(ByVal StepId As String, ByVal Instructions As String, ByVal Duration As String, ByVal Distance As String) As String
        Dim TransactionLines(20) As String
        Dim charsPerLine As Integer = 40
        Dim breakChar As String = "^^^^"
        ' The leading "*" marks the start of a step; the indentation pass below relies on it to
        ' leave the first line of a step unindented.
        Instructions = "*" & StepId & " " & Instructions.Trim
        Dim LineLength As Integer
        Dim sb As New System.Text.StringBuilder(Instructions)
        sb.Append(" " & "(" & Distance & "  - " & Duration & ")")

        ' Each boundary is measured on the growing buffer, so the 4-character markers count toward
        ' later lines. With a first break at 40, the second break is searched at 80, which leaves
        ' 36 characters of text. At most 50 breaks are made.
        For x = 1 To 50
            If sb.Length >= x * charsPerLine Then
                LineLength = x * charsPerLine
                If sb.Length > LineLength Then
                    If sb.Chars(LineLength) <> " " Then
                        ' Steps back to the last space at or before the boundary. If there is no
                        ' space, it stops at 0 and the marker goes at the very start.
                        Do Until sb.Chars(LineLength) = " " Or LineLength <= 0
                            LineLength -= 1
                        Loop
                    End If
                    sb.Insert(LineLength, breakChar)
                Else
                    Exit For
                End If
            Else
                Exit For
            End If
        Next

        ' Drops the space that followed each break, so continuation text starts right after the
        ' marker.
        sb.Replace(breakChar & " ", breakChar)
        sb.Append(breakChar)

        ' Runs backwards so each 3-space insert does not shift markers not yet visited. The
        ' trailing marker fails the first test and gets no indent; a marker followed by "*" also
        ' gets none.
        For x = sb.Length - 1 To 0 Step -1
            If x + breakChar.Length < sb.Length AndAlso sb.ToString(x, breakChar.Length) = breakChar AndAlso sb.Chars(x + breakChar.Length) <> "*"c Then
                sb.Insert(x + breakChar.Length, Space(3))
            End If
        Next
        sb.Replace("xxxxx", vbCrLf)

        Dim s1 As String = ""
        For n As Integer = 0 To sb.Length - 1
            s1 += " " & sb(n) & "    " & Asc(sb(n))
        Next

        Return sb.ToString
    End Function
End Module
