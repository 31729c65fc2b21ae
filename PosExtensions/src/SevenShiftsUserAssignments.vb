''' <summary>
''' Groups plain property classes that describe one nested record. Rootobject carries a Data plus a
''' string _object, and Data holds one Location, one Department and one Role, each a single object
''' rather than a list. Nesting them inside the outer class keeps these names apart from the
''' same-named classes in the other files.
''' </summary>
Public Class SevenShiftsUserAssignments
    Public Class Rootobject
        Public Property data As Data
        Public Property _object As String
    End Class

    Public Class Data
        Public Property locations As Location
        Public Property departments As Department
        Public Property roles As Role
    End Class

    Public Class Location
        Public Property id As Integer
        Public Property name As String
    End Class

    Public Class Department
        Public Property id As Integer
        Public Property company_id As Integer
        Public Property location_id As Integer
        Public Property name As String
    End Class

    Public Class Role
        Public Property id As Integer
        Public Property company_id As Integer
        Public Property location_id As Integer
        Public Property department_id As Integer
        Public Property name As String
        Public Property is_primary As Boolean
        Public Property skill_level As Integer
        Public Property sort As Integer
    End Class

End Class
