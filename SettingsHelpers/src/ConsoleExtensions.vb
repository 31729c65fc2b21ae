''' <summary>
''' Writes text to the console only while a debugger is attached.
''' </summary>
Module ConsoleExtensions
    Public Sub ConsoleDebugWriteLine(consoleText As String)
        If System.Diagnostics.Debugger.IsAttached Then
            System.Console.WriteLine(consoleText)
        End If
    End Sub

End Module
