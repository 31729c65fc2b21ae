' Holds one time punch as a Rootobject wrapping a single Data record, with the same fields as a
' punch list entry but with clocked_in, created and modified typed as DateTime.
Namespace SevenShifts.Models
    Public Class SevenShiftsTimePunchResponse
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
            Public Property hourly_wage As Integer
            Public Property approved As Boolean
            Public Property clocked_in As DateTime
            ''' <summary>
            ''' clocked_out is Object rather than DateTime, so any use as a time needs a type check
            ''' and conversion first.
            ''' </summary>
            Public Property clocked_out As Object
            Public Property notes As String
            Public Property auto_clocked_out As Boolean
            Public Property clocked_in_offline As Boolean
            Public Property clocked_out_offline As Boolean
            Public Property tips As Integer
            Public Property created As DateTime
            Public Property modified As DateTime
            Public Property deleted As Boolean
            Public Property pos_type As String
            ''' <summary>
            ''' breaks is untyped too, kept as whatever value is assigned.
            ''' </summary>
            Public Property breaks As Object
        End Class

    End Class
End Namespace
