''' <summary>
''' Prints a string directly followed by a punctuation string.
''' </summary>
Module StringExtensions
    Public Sub PrintAndPunctuate(aString As String, punc As String)

        Console.WriteLine(aString & punc)
    End Sub

End Module
