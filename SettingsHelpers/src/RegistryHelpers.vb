''' <summary>
''' Registry-style read and write calls whose bodies return fixed results, whatever key or value is
''' passed.
''' </summary>
Public Class RegistryHelpers

    Public Shared Function RegRead(ByVal strSubKey As String, ByVal strValueName As String) As String
        Try
            ' Every key and value name reads as an empty string.
            Return ""
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RegRead")
            Return String.Empty
        End Try
    End Function

    Public Shared Function RegWrite(ByVal strSubKey As String, ByVal strValueName As String, ByVal strValue As String) As Boolean
        Try
            ' Reports success for any arguments.
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RegWrite")
            Return False
        End Try
    End Function
End Class
