''' <summary>
''' The switches the program was started with, e.g. "/CallCenter" or "/TabletPos" on the command
''' line. A switch is matched without its leading "/" or "-" and without regard to case.
''' </summary>
Public Module StartupParameters

    Public Function IsCallCenter() As Boolean
        Return HasParameter("CallCenter")
    End Function

    ''' <summary>
    ''' True on Android, or when started with "/Android" by the host that stands in for it.
    ''' </summary>
    Public Function IsAndroidDevice() As Boolean
        Return System.OperatingSystem.IsAndroid() OrElse HasParameter("Android")
    End Function

    Public Function IsTabletPos() As Boolean
        Return HasParameter("TabletPos")
    End Function

    Public Function AddItemToSeperateOrder() As Boolean
        Return HasParameter("AddItemToSeperateOrder")
    End Function

    Private Function HasParameter(parameterName As String) As Boolean
        Try
            Return Environment.GetCommandLineArgs().Skip(1).Any(Function(x) String.Equals(x.TrimStart("/"c, "-"c), parameterName, StringComparison.OrdinalIgnoreCase))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "HasParameter")
            Return False
        End Try
    End Function

End Module
