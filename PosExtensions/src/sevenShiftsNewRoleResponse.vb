''' <summary>
''' Models the reply to creating a role: Rootobject wraps one Data record and a string tag. Unlike
''' the retrieve response, created and modified are Date, while job_code and stations are left as
''' Object.
''' </summary>
Public Class SevenShiftsNewRoleResponse
    Public Class Rootobject
        Public Property data As Data
        Public Property _object As String
    End Class

#Region "Base"
    Public Class Data
        Public Property id As Integer
        Public Property company_id As Integer
        Public Property location_id As Integer
        Public Property department_id As Integer
        Public Property color As String
        Public Property num_stations As Integer
        Public Property name As String
        Public Property job_code As Object
        Public Property sort As Integer
        Public Property stations As Object
        Public Property created As Date
        Public Property modified As Date
        Public Property is_tipped_role As Boolean
    End Class

#End Region
End Class
