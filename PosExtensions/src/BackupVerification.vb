''' <summary>
''' Nests a private record pairing a business name and serial number with a timestamp.
''' </summary>
Public Class BackupVerification
    Private Class BackupVerificationInfo
        Public Property BusinessName As String
        Public Property SerialNumber As String
        Public Property TimeStamp As Date
    End Class

End Class
