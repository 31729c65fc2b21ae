' Reads the CmdStatus field from XML command responses and turns their numbered print lines into
' slip text. The DCDirect helpers look for CmdStatus directly under the root, and the Datacap
' helpers look under CmdResponse; each pair offers a match test and a raw-value getter. Every
' method logs exceptions and falls back to False or an empty string.
Imports SettingsHelpers
Imports System.IO

Public Class DatacapHelpers
    Public Shared Function DCDirectCmdStatusMatch(response As String, expectedValue As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(response) Then
                ' A missing CmdStatus element makes .Value throw a NullReferenceException, so the
                ' method logs it and returns False rather than failing the caller.
                If XElement.Parse(response).Element("CmdStatus").Value = expectedValue Then Return True Else Return False
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Function DCDirectCmdStatusValue(response As String) As String
        Try
            If Not String.IsNullOrEmpty(response) Then
                Return XElement.Parse(response).Element("CmdStatus").Value
            Else
                Return ""
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ""
        End Try
    End Function

    Public Shared Function DatacapCmdStatusMatch(response As String, expectedValue As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(response) Then
                ' Both CmdResponse and its CmdStatus child must exist, so a response whose
                ' CmdStatus sits directly under the root gives False here but can match in
                ' DCDirectCmdStatusMatch.
                If XElement.Parse(response).Element("CmdResponse").Element("CmdStatus").Value = expectedValue Then Return True Else Return False
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Function DatacapCmdStatusValue(response As String) As String
        Try
            If Not String.IsNullOrEmpty(response) Then
                Return XElement.Parse(response).Element("CmdResponse").Element("CmdStatus").Value
            Else
                Return ""
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ""
        End Try
    End Function

    Public Shared Function ParsePrintDataDCDirect(response As String) As String
        Try
            Dim slip = ""
            ' A null response makes the StringReader constructor throw, which the handler turns
            ' into an empty slip.
            Using reader As StringReader = New StringReader(response)
                Dim line As String
                Do
                    line = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    line = line.Trim
                    If line.StartsWith("<Line") Then
                        For lineNum = 1 To 50
                            ' Only an opening tag followed by "." is removed, and only tags
                            ' numbered 1 to 50 are stripped; for example "<Line3>.TOTAL</Line3>"
                            ' becomes "TOTAL".
                            line = line.Replace("<Line" & lineNum & ">.", "")
                            line = line.Replace("</Line" & lineNum & ">", "")
                        Next
                        slip = slip & line & vbCr
                    End If
                Loop While line IsNot Nothing
            End Using
            Return slip
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The print lines of a Datacap response, which may stand on one line of XML: the text of each
    ''' &lt;LineN&gt; element in order, a leading "." removed as in ParsePrintDataDCDirect, each
    ''' followed by vbCr. A null response or no lines give "".
    ''' </summary>
    Public Shared Function ParsePrintData(response As String) As String
        Try
            Dim slip = ""
            ' The backreference \1 pairs each opening tag with the closing tag of the same number,
            ' and Singleline lets a line's text span newlines; for example
            ' "<Line1>.A</Line1><Line2>B</Line2>" yields "A" vbCr "B" vbCr.
            For Each lineMatch As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(If(response, ""), "<Line(\d+)>(.*?)</Line\1>", System.Text.RegularExpressions.RegexOptions.Singleline)
                Dim line As String = lineMatch.Groups(2).Value.Trim
                If line.StartsWith(".") Then line = line.Substring(1)
                slip = slip & line & vbCr
            Next
            Return slip
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ""
        End Try
    End Function

End Class
