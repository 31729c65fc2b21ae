''' <summary>
''' Four named values, numbered 0 to 3 by default, distinguishing date-time selection callers.
''' </summary>
Public Enum DateTimeSelectionCallingFunction
    HoldOrder
    Reservation
    ReservationsStartDate
    ReservationsEndDate
End Enum
