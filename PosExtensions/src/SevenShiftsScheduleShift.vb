' Models a list of scheduled shifts. Rootobject wraps the Datum entries, and each Datum ties a
' user to a location, department, role and station through integer ids.
Imports System.Collections.Generic

Public Class SevenShiftsScheduleShift


    Public Class Rootobject
        Public Property data As List(Of Datum)
        ''' <summary>
        ''' Brackets escape the Object keyword, so the property keeps the plain name object instead
        ''' of an underscore prefix.
        ''' </summary>
        Public Property [object] As String
    End Class

    Public Class Datum
        Public Property id As Integer
        Public Property location_id As Integer
        Public Property user_id As Integer
        Public Property department_id As Integer
        Public Property role_id As Integer
        Public Property station_id As Integer
        Public Property company_id As Integer
        Public Property station_name As String
        ''' <summary>
        ''' start and _end stay strings, and nothing here parses them into times.
        ''' </summary>
        Public Property start As String
        Public Property _end As String
        Public Property business_decline As Boolean
        Public Property close As Boolean
        Public Property publish_status As String
        Public Property open As Boolean
        Public Property notes As String
        Public Property attendance_status As String
    End Class

End Class
