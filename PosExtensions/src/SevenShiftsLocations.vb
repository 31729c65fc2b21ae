''' <summary>
''' Models a single-location response. Unlike the department listing, Rootobject.data here is one
''' Datum, not a list, yet it still carries a Meta with a paging Cursor. Datum holds the address,
''' coordinates, time zone and a weekly schedule spread across separate per-day properties. No
''' behavior is defined, so every value is set from outside.
''' </summary>
Public Class SevenShiftsLocations

    Public Class Rootobject
        Public Property data As Datum
        Public Property meta As Meta
        Public Property _object As String
    End Class

    Public Class Meta
        Public Property cursor As Cursor
    End Class

    Public Class Cursor
        Public Property current As String
        Public Property prev As Object
        ''' <summary>
        ''' This is typed String here, while the department Cursor types the same field as Object,
        ''' so code handling both must not assume one type.
        ''' </summary>
        Public Property _next As String
        Public Property count As Integer
    End Class

    Public Class Datum
        Public Property id As Integer
        Public Property company_id As Integer
        Public Property name As String
        Public Property country As String
        Public Property state As String
        Public Property city As String
        Public Property formatted_address As String
        Public Property lat As Double
        Public Property lng As Double
        Public Property place_id As String
        Public Property timezone As String
        Public Property timezone_updated As Boolean
        Public Property hash As String
        Public Property mapping_id As String
        Public Property department_based_budget As Boolean
        Public Property holiday_pay As Boolean
        Public Property auto_send_log_book_time As Object
        ''' <summary>
        ''' Times are raw strings with no parsing. Each weekday has its own open, close and
        ''' is_closed properties, so code for a given day must pick the matching three by name.
        ''' </summary>
        Public Property mon_hours_close As String
        Public Property tue_hours_close As String
        Public Property wed_hours_close As String
        Public Property thu_hours_close As String
        Public Property fri_hours_close As String
        Public Property sat_hours_close As String
        Public Property sun_hours_close As String
        Public Property mon_hours_open As String
        Public Property tue_hours_open As String
        Public Property wed_hours_open As String
        Public Property thu_hours_open As String
        Public Property fri_hours_open As String
        Public Property sat_hours_open As String
        Public Property sun_hours_open As String
        Public Property mon_is_closed As Boolean
        Public Property tue_is_closed As Boolean
        Public Property wed_is_closed As Boolean
        Public Property thu_is_closed As Boolean
        Public Property fri_is_closed As Boolean
        Public Property sat_is_closed As Boolean
        Public Property sun_is_closed As Boolean
        Public Property shift_feedback As Boolean
        Public Property message As String
        ''' <summary>
        ''' Like departments, locations store created and modified as Date, while the company model
        ''' keeps them as String.
        ''' </summary>
        Public Property created As Date
        Public Property modified As Date
    End Class


End Class
