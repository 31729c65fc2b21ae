''' <summary>
''' Models a paged department listing: Rootobject pairs a list of Datum records with a Meta whose
''' Cursor holds the paging positions, but no paging logic lives in these classes.
''' </summary>
Public Class SevenShiftsDepartments

    Public Class Rootobject
        Public Property data As List(Of Datum)
        Public Property meta As Meta
        Public Property _object As String
    End Class

    Public Class Meta
        Public Property cursor As Cursor
    End Class

    Public Class Cursor
        Public Property current As String
        Public Property prev As Object
        Public Property _next As Object
        Public Property count As Integer
    End Class

    Public Class Datum
        Public Property id As Integer
        Public Property company_id As Integer
        Public Property location_id As Integer
        Public Property name As String
        ''' <summary>
        ''' The underscore prefix is needed because Default is a VB keyword in any casing.
        ''' </summary>
        Public Property _default As Boolean
        Public Property deleted As Object
        Public Property created As Date
        Public Property modified As Date
    End Class


End Class
