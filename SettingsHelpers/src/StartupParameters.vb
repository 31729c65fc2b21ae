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

    ''' <summary>
    ''' True when started with "/TabletPos", or when the start says so in its runtime configuration
    ''' (switch TabletPos), as the host that stands in for the Android head does.
    ''' </summary>
    Public Function IsTabletPos() As Boolean
        Dim tabletSwitch As Boolean
        Return HasParameter("TabletPos") OrElse (AppContext.TryGetSwitch("TabletPos", tabletSwitch) AndAlso tabletSwitch)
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
