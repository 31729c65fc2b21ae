''' <summary>
''' The parts of a Google Maps reverse geocoding answer that the deliveries screen reads: the
''' formatted address of each result, best match first.
''' </summary>
Public Class GoogleMapsReverseGeocodeInfo

    Public Class Root
        Public Property results As List(Of Result)
        Public Property status As String
    End Class

    Public Class Result
        Public Property formatted_address As String
    End Class

End Class
