''' <summary>
''' Models one role record inside an envelope: Rootobject holds a single Data plus a string tag.
''' Data keeps created and modified as plain strings, so callers must parse them. It also carries
''' is_tipped_role, which the paged list's Datum lacks.
''' </summary>
Public Class SevenShiftsRetrieveRoleResponse
    Public Class Rootobject
        Public Property data As Data
        Public Property _object As String
    End Class

    Public Class Data
        Public Property id As Integer
        Public Property company_id As Integer
        Public Property location_id As Integer
        Public Property department_id As Integer
        Public Property color As String
        Public Property num_stations As Integer
        Public Property name As String
        Public Property job_code As String
        Public Property sort As Integer
        ''' <summary>
        ''' Items are untyped Object here, unlike the Station list in SevenShiftsRoles.
        ''' </summary>
        Public Property stations As List(Of Object)
        Public Property created As String
        Public Property modified As String
        Public Property is_tipped_role As Boolean
    End Class
End Class
