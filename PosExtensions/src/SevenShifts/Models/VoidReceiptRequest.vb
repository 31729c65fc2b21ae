' Every new instance starts with both totals at 0 and status set to "voided".
Namespace SevenShifts.Models
Public Class VoidReceiptRequest

    Public Property net_total As Integer = 0
    Public Property gross_total As Integer = 0
    Public Property status As String = "voided"

End Class
End Namespace
