' Lets a caught exception log itself: the caller-info attributes supply the calling member, file
' and line, so the call site passes only the exception.
Imports System.Runtime.CompilerServices

Public Module ExtensionMethods

    ''' <summary>
    ''' ex.WriteErrorLog() is the same as ErrorLog.WriteErrorLog(ex).
    ''' </summary>
    <Extension>
    Public Sub WriteErrorLog(exc As Exception, <CallerMemberName> Optional memberName As String = "", <CallerFilePath> Optional sourceFilePath As String = "", <CallerLineNumber> Optional sourceLineNumber As Integer = 0)
        ErrorLog.WriteErrorLog(exc, memberName, sourceFilePath, sourceLineNumber)
    End Sub

End Module
