Public Class cItemData
    ''' <summary>
    ''' Pairs a display name with an ID; a list shows only the name.
    ''' </summary>
    Structure ItemData
        Public Name As String
        Public ID As String
        Public Sub New(ByVal sDeviceName As String, ByVal lDeviceID As String)
            Name = sDeviceName
            ID = lDeviceID
        End Sub
        Public Overrides Function ToString() As String
            ' This is how ListBox will know
            ' what to display
            Return Name
        End Function
    End Structure
End Class
