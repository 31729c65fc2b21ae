''' <summary>
''' Declares an empty public class with no members.
''' </summary>
Public Class TemptHelpers
End Class
