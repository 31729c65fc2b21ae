' Nests Data, which holds uuid and receipt_id strings, under the single data property of
' Rootobject.
Namespace SevenShifts.Models
Public Class SevenShiftsReceiptResponseOK

    Public Class Rootobject
        Public Property data As Data
    End Class

    Public Class Data
        Public Property uuid As String
        Public Property receipt_id As String
    End Class

End Class
End Namespace
