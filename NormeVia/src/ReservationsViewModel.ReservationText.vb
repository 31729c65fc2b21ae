Partial Public Class ReservationsViewModel
End Class
