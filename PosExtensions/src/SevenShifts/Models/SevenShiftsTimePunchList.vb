' Property-only classes that hold time punch, break and user records as plain data, with each
' Rootobject standing for a whole message. A punch list Rootobject carries a list of Datum punches
' plus Meta, whose Cursor holds a count and position values. The clock-out, break and user classes
' are flat shapes with a few fields. No member contains logic or shared state, so nothing depends
' on call order.
Namespace SevenShifts.Models
    Public Class SevenShiftsTimePunchList
        Public Class Rootobject
            ''' <summary>
            ''' No initializer, so data stays Nothing until assigned, unlike the break and id lists
            ''' below that start empty.
            ''' </summary>
            Public Property data As List(Of Datum)
            Public Property meta As Meta
            Public Property _object As String
        End Class

        Public Class Meta
            Public Property cursor As Cursor
        End Class

        Public Class Cursor
            ''' <summary>
            ''' current and prev are typed Object, so values are kept without conversion and need a
            ''' cast before use.
            ''' </summary>
            Public Property current As Object
            Public Property prev As Object
            Public Property _next As String
            Public Property count As Integer
        End Class

        Public Class Datum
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
            ''' <summary>
            ''' Times stay strings here, whereas the single-punch response types clocked_in as
            ''' DateTime.
            ''' </summary>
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
            Public Property breaks As Object
        End Class

    End Class

    Public Class SevenShiftsClockOutPunchInfo

        Public Property clocked_in As String
        Public Property clocked_out As String

    End Class

    Public Class SevenShiftsStartBreakInfo

        Public Class Rootobject
            ''' <summary>
            ''' Starts as an empty list, so breaks can be added without creating the list first.
            ''' </summary>
            Public Property breaks As New List(Of Break)
        End Class

        Public Class Break
            Public Property [in] As String
            Public Property paid As Boolean
        End Class


    End Class

    Public Class SevenShiftsEndBreakInfo

        Public Class Rootobject
            Public Property breaks As New List(Of Break)
        End Class

        Public Class Break
            ''' <summary>
            ''' Brackets escape the keywords In and Out; unlike the start shape, each break here
            ''' carries both times.
            ''' </summary>
            Public Property [in] As String
            Public Property [out] As String
            Public Property paid As Boolean
        End Class


    End Class

    Public Class SevenShiftsUser

        Public Class Rootobject
            Public Property first_name As String
            Public Property last_name As String
            Public Property email As String
            Public Property mobile_number As String
            Public Property type As String
            Public Property language As String
            Public Property location_ids As New List(Of Integer)
            Public Property department_ids As New List(Of Integer)
        End Class

    End Class

End Namespace
