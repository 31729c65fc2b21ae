' Holds pole-display settings: port parameters such as baud and parity, two lines of text, and
' display options. It has no behavior of its own.
Imports System.IO.Ports
Public Class PoleDisplaySettings

    Public Property Baud As String
    Public Property CodePage As Integer
    Public Property FontSet As Integer
    Public Property CommPort As String
    Public Property DataBits As Integer
    Public Property DisplayEnabled As Boolean
    Public Property DisplayInterface As String
    Public Property DisplayType As Integer
    Public Property FlowControl As String
    Public Property Line1 As String
    Public Property Line2 As String
    Public Property BlinkIdleText As Boolean
    ''' <summary>
    ''' Uses the System.IO.Ports enum directly.
    ''' </summary>
    Public Property Parity As IO.Ports.Parity
    Public Property StopBits As Integer

End Class
