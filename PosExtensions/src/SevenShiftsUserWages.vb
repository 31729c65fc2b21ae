''' <summary>
''' Holds the property shapes for wage records. Rootobject wraps a Data whose current_wages is a
''' single Current_Wages entry, and upcoming_wages is left untyped as Object.
''' </summary>
Public Class SevenShiftsUserWages
    Public Class Rootobject
        Public Property data As Data
        Public Property _object As String
    End Class

    Public Class Data
        Public Property current_wages As Current_Wages
        Public Property upcoming_wages As Object
    End Class

    Public Class Current_Wages
        Public Property id As Integer
        Public Property effective_date As String
        ''' <summary>
        ''' Nullable, so a wage record may carry no role at all; the create class below uses a plain
        ''' Integer there, which stays 0 when never set.
        ''' </summary>
        Public Property role_id As Integer?
        Public Property wage_type As String
        Public Property wage_cents As Integer
        Public Property created As Date
        Public Property modified As Date
    End Class
End Class
''' <summary>
''' A top-level class rather than a nested one, so it is referred to by its own name; it repeats the
''' wage fields without the id and timestamps.
''' </summary>
Public Class SevenShiftsCreateWageInfo
    Public Property role_id As Integer
    Public Property effective_date As String
    Public Property wage_type As String
    Public Property wage_cents As Integer

End Class
Public Class SevenShiftsCreateWageResponse
    Public Class Rootobject
        Public Property data As Data
        Public Property _object As String
    End Class

    Public Class Data
        Public Property id As Integer
        Public Property effective_date As String
        Public Property role_id As Integer?
        Public Property wage_type As String
        Public Property wage_cents As Integer
        ''' <summary>
        ''' Unlike Current_Wages, the timestamps here stay strings and are not parsed into Date.
        ''' </summary>
        Public Property created As String
        Public Property modified As String
    End Class
End Class
