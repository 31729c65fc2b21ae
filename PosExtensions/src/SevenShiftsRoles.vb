''' <summary>
''' Models a paged list of roles. Rootobject carries the Datum items plus Meta, whose Cursor
''' describes the paging. Each Datum nests its Station entries, and each Station links back through
''' role_id.
''' </summary>
Public Class SevenShiftsRoles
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
        ''' current and prev are Object, so any value, including Nothing, is taken as is; only _next
        ''' is typed String.
        ''' </summary>
        Public Property current As Object
        Public Property prev As Object
        Public Property _next As String
        Public Property count As Integer
    End Class

    Public Class Datum
        Public Property id As Integer
        Public Property company_id As Integer
        Public Property location_id As Integer
        Public Property department_id As Integer
        Public Property color As String
        Public Property num_stations As Integer
        Public Property name As String
        Public Property job_code As String
        Public Property sort As Integer
        Public Property stations As List(Of Station)
        ''' <summary>
        ''' created and modified are Object here, not String or Date as in the single-role types, so
        ''' their value is not converted.
        ''' </summary>
        Public Property created As Object
        Public Property modified As Object
    End Class

    Public Class Station
        Public Property id As Integer
        Public Property role_id As Integer
        Public Property station_number As Integer
        Public Property name As String
    End Class
End Class
