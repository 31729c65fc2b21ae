''' <summary>
''' Holds the credentials, merchant and store identifiers, and address for the connection.
''' </summary>
Public Class CloudbedsSettings
    Public Property Username As String
    Public Property Password As String
    Public Property MerchantId As String
    Public Property StoreId As String
    Public Property Url As String
End Class
