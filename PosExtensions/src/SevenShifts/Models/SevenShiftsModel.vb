' Holds plain property classes for bodies exchanged with the 7shifts API when creating a user and
' when assigning that user a role. Each response type wraps a Rootobject whose data property
' carries the Data record. A separate error class with title, type, status and detail holds a
' failure body. There are no methods or shared state; callers fill and read these properties
' directly.
Namespace SevenShifts.Models
    ''' <summary>
    ''' Serves only as a container, so its nested Rootobject and Data stay distinct types from the
    ''' same-named classes under AddUserToRoleResponse.
    ''' </summary>
    Public Class CreateUserResponse
        Public Class Rootobject
            Public Property data As Data
            ''' <summary>
            ''' The leading underscore keeps the name from colliding with the Visual Basic Object
            ''' keyword.
            ''' </summary>
            Public Property _object As String
        End Class

        Public Class Data
            Public Property id As Integer
            ''' <summary>
            ''' Object-typed members such as this one accept any value or Nothing, so readers must
            ''' test and convert before use.
            ''' </summary>
            Public Property identity_id As Object
            Public Property company_id As Integer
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
            Public Property last_login As Object
            Public Property active As Boolean
            Public Property photo As String
            Public Property notes As String
            Public Property timezone As Object
            Public Property type As String
            Public Property punch_id As String
            Public Property employee_id As Object
            ''' <summary>
            ''' Typed as String rather than a number, so any arithmetic on it needs parsing first.
            ''' </summary>
            Public Property max_weekly_hours As String
            Public Property invited As Object
            Public Property invite_accepted As Object
            Public Property is_new As Boolean
            Public Property birth_date As Object
            Public Property language As String
            Public Property appear_as_employee As Boolean
            Public Property subscribe_to_updates As Boolean
            Public Property skill_level As Integer
            Public Property hourly_wage As Integer
            Public Property wage_type As String
            Public Property sms_me_schedules As Boolean
            Public Property notify_ot_risk As Boolean
            Public Property push As Boolean
            Public Property permissions_template_id As Integer
            Public Property onboarding_required As Boolean
            ''' <summary>
            ''' DateTime is a value type, so an unset value is DateTime.MinValue, never Nothing.
            ''' </summary>
            Public Property created As DateTime
            Public Property modified As DateTime
            Public Property hire_date As Object
        End Class
    End Class

    ''' <summary>
    ''' Has the same four members as AddUserToRoleResponseError, so code handling one failure shape
    ''' can mirror the other.
    ''' </summary>
    Public Class CreateUserResponseError
        Public Property title As String
        Public Property type As String
        Public Property status As Integer
        Public Property detail As String
    End Class

    Public Class UserRoleObject
        ''' <summary>
        ''' Its role_id matches AddUserToRoleResponse.Data.role_id in name and type.
        ''' </summary>
        Public Property role_id As Integer
    End Class

    Public Class AddUserToRoleResponse
        Public Class Rootobject
            Public Property data As Data
            Public Property _object As String
        End Class

        Public Class Data
            Public Property role_id As Integer
            Public Property name As String
            Public Property department_id As Integer
            Public Property location_id As Integer
            Public Property is_primary As Boolean
            Public Property skill_level As Integer
            Public Property sort As Integer
        End Class
    End Class

    Public Class AddUserToRoleResponseError
        Public Property title As String
        Public Property type As String
        Public Property status As Integer
        Public Property detail As String
    End Class

End Namespace
