''' <summary>
''' Defines three Integer values: Visible is 0, Hidden is 1 and Collapsed is 2.
''' </summary>
Public Enum Visibility
    Visible
    Hidden
    Collapsed
End Enum
