' Nests a wide Data record of integer ids, Boolean flags, string timestamps, notes and breaks
' under Rootobject, which also carries an _object string.
Namespace SevenShifts.Models
Public Class SevenShiftsTimePunchExists
    Public Class Rootobject
        Public Property data As Data
        Public Property _object As String
    End Class

    Public Class Data
        Public Property id As Integer
        Public Property company_id As Integer
        Public Property shift_id As Integer
        Public Property user_id As Integer
        Public Property editable_punch As Boolean
        Public Property role_id As Integer
        Public Property location_id As Integer
        Public Property department_id As Integer
        ''' <summary>
        ''' hourly_wage and tips are Integer, so they hold whole numbers only.
        ''' </summary>
        Public Property hourly_wage As Integer
        Public Property approved As Boolean
        Public Property clocked_in As String
        Public Property clocked_out As String
        Public Property notes As String
        Public Property auto_clocked_out As Boolean
        Public Property clocked_in_offline As Boolean
        Public Property clocked_out_offline As Boolean
        Public Property tips As Integer
        Public Property created As String
        Public Property modified As String
        Public Property deleted As Boolean
        Public Property pos_type As String
        ''' <summary>
        ''' Unlike SevenShiftsTimePunch.Rootobject.breaks, this list has no initializer, so it is
        ''' Nothing until assigned and must be checked before iterating.
        ''' </summary>
        Public Property breaks As List(Of Break)
    End Class

    ''' <summary>
    ''' Has the same members as SevenShiftsTimePunch.Break but is a separate type, so values must be
    ''' copied field by field between the two.
    ''' </summary>
    Public Class Break
        Public Property paid As Boolean
        Public Property _in As String
        Public Property out As String
        Public Property custom_break_id As Integer
    End Class

End Class
End Namespace
