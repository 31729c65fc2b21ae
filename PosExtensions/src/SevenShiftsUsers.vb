''' <summary>
''' Describes a paged list of user records. Rootobject carries a List of Datum plus a Meta whose
''' Cursor holds the paging fields, and each Datum is a flat set of properties for one user. The
''' outer class scopes Rootobject, Meta and the rest so they do not collide with same-named classes
''' in other files.
''' </summary>
Public Class SevenShiftsUsers
    Public Class Rootobject
        Public Property data As List(Of Datum)
        Public Property meta As Meta
        Public Property _object As String
    End Class

    Public Class Meta
        Public Property cursor As Cursor
    End Class

    Public Class Cursor
        ''' <summary>
        ''' current and prev are typed Object, so they take whatever value is assigned, while _next
        ''' is a string.
        ''' </summary>
        Public Property current As Object
        Public Property prev As Object
        Public Property _next As String
        Public Property count As Integer
    End Class

    Public Class Datum
        Public Property id As Integer
        ''' <summary>
        ''' The Integer? fields here are Nothing when no value is set, unlike id, which defaults to
        ''' 0.
        ''' </summary>
        Public Property identity_id As Integer?
        Public Property company_id As Integer?
        Public Property first_name As String
        Public Property last_name As String
        Public Property preferred_first_name As String
        Public Property preferred_last_name As String
        Public Property pronouns As Object
        Public Property email As String
        Public Property mobile_number As String
        Public Property home_number As String
        Public Property address As String
        Public Property postal_zip As String
        Public Property city As String
        Public Property prov_state As String
        Public Property invite_status As String
        Public Property last_login As Date?
        Public Property active As Boolean
        Public Property photo As String
        Public Property notes As String
        ''' <summary>
        ''' hire_date and birth_date are kept as strings, whereas last_login above is a nullable
        ''' Date.
        ''' </summary>
        Public Property hire_date As String
        Public Property timezone As Object
        Public Property type As String
        Public Property punch_id As String
        Public Property employee_id As String
        Public Property max_weekly_hours As String
        Public Property invited As String
        Public Property invite_accepted As String
        Public Property is_new As Boolean
        Public Property birth_date As String
        Public Property language As String
        Public Property appear_as_employee As Boolean
        Public Property subscribe_to_updates As Boolean
        Public Property skill_level As Integer?
        Public Property hourly_wage As Integer?
        Public Property wage_type As String
        Public Property sms_me_schedules As Boolean
        Public Property notify_ot_risk As Boolean
        Public Property push As Boolean
    End Class

End Class
