''' <summary>
''' Returns the text unchanged for any language id, without awaiting anything.
''' </summary>
Public Class TranslationService
    Public Shared Async Function Translate(ByVal text As String, ByVal languageId As Integer) As Threading.Tasks.Task(Of String)
        Return text
    End Function

End Class
