Imports System.Runtime.CompilerServices

''' <summary>
''' The caller's source file and line, for the error log: GetCurrentFile and GetLineNumber called
''' without arguments give the file and line where they are written.
''' </summary>
Public Module CallerInfo

    Public Function GetCurrentFile(<CallerFilePath> Optional sourceFilePath As String = "") As String
        Return sourceFilePath
    End Function

    Public Function GetLineNumber(<CallerLineNumber> Optional sourceLineNumber As Integer = 0) As Integer
        Return sourceLineNumber
    End Function

End Module
