' Maps status and state code strings to display colors, given as either a color name or a hex
' string. Any value that is not listed, including Nothing, falls through to Case Else and returns
' red "#FF0000".
Namespace UberEats
Public Class UberEatsColorConverters

    ''' <summary>
    ''' SCHEDULED is highlighted, ACTIVE and COMPLETED show no color, and anything else is red.
    ''' </summary>
    Public Shared Function StatusColor(ByVal status As String) As String

        Select Case status
            Case "SCHEDULED"
                Return "DarkGoldenrod"
            Case "ACTIVE"
                Return "Transparent"
            Case "COMPLETED"
                Return "Transparent"
            Case Else
                Return "#FF0000"
        End Select

    End Function

    ''' <summary>
    ''' FAILED returns the same red as unknown states, so callers cannot tell the two apart by
    ''' color.
    ''' </summary>
    Public Shared Function StateColor(ByVal state As String) As String

        Select Case state
            Case "OFFERED"
                Return "Transparent"
            Case "ACCEPTED"
                Return "Transparent"
            Case "HANDED_OFF"
                Return "Transparent"
            Case "SUCCEEDED"
                Return "Transparent"
            Case "FAILED"
                Return "#FF0000"
            Case Else
                Return "#FF0000"
        End Select

    End Function

End Class
End Namespace
