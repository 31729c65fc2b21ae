''' <summary>
''' Plain property-only classes describing a company listing: Rootobject holds a list of Datum
''' records, and each Datum carries one nested Meta. Nothing is computed or validated here. Each
''' value is whatever a caller or deserializer assigns, and reference-typed properties stay Nothing
''' until set.
''' </summary>
Public Class SevenShiftsCompanies
    Public Class Rootobject
        Public Property data As List(Of Datum)
        ''' <summary>
        ''' The leading underscore avoids a clash with the VB keyword Object, since VB keywords
        ''' match regardless of case.
        ''' </summary>
        Public Property _object As String
    End Class

    Public Class Datum
        Public Property id As Integer
        Public Property name As String
        Public Property uuid As String
        Public Property country As String
        Public Property photo As String
        Public Property plan_id As String
        ''' <summary>
        ''' These timestamps are kept as String, not Date, so any parsing or comparison is left to
        ''' the code that reads them.
        ''' </summary>
        Public Property created As String
        Public Property modified As String
        Public Property expires As String
        Public Property days_to_expire As Integer
        Public Property converted As Object
        Public Property pos As String
        Public Property status As String
        Public Property start_week_on As Integer
        Public Property meta As Meta
    End Class

    Public Class Meta
        Public Property onboarding_complete As Boolean
        Public Property buy_now As Boolean
        Public Property employee_count_range As String
        Public Property trial_checklist_stored_locally As Boolean
        Public Property signup_utm_source As String
        Public Property utm_source As String
        Public Property signup_content_source As String
        Public Property api_key As String
    End Class

End Class
