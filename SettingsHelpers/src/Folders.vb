' Builds paths to the application's folders and creates each folder on demand before returning its
' path. Most of the folders sit under the user's roaming ApplicationData folder;
' CustomReportsFolder uses the desktop. Each function drops the trailing backslash for the
' existence check and the creation call. It then returns the path with the backslash, so callers
' can append a file name directly. On failure, most functions log through ErrorLog.WriteErrorLog
' and return an empty string. LicFileFolder is the exception: it logs nothing.
Imports Microsoft.VisualBasic

Public Class Folders

    Public Shared Function StandardReportsFolder() As String
        Try
            Dim sFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Welsanex Point Of Sale\XML\Reports\Standard\"
            ' Strings.Left with Len-1 removes the final "\", so "...\Standard\" is checked as
            ' "...\Standard". Directory.CreateDirectory also creates any missing parent folders,
            ' such as XML and Reports.
            If IO.Directory.Exists(Strings.Left(sFolder, Strings.Len(sFolder) - 1)) = False Then IO.Directory.CreateDirectory(Strings.Left(sFolder, Strings.Len(sFolder) - 1))
            Return sFolder
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "StandardReportsFolder")
            ' An empty return means callers that append a file name get a bare relative name.
            Return String.Empty
        End Try
    End Function

    Public Shared Function CustomReportsFolder() As String
        Try
            ' Uses the desktop rather than ApplicationData, so this folder is visible to the user.
            Dim sFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\Custom Reports\"
            If IO.Directory.Exists(Strings.Left(sFolder, Strings.Len(sFolder) - 1)) = False Then IO.Directory.CreateDirectory(Strings.Left(sFolder, Strings.Len(sFolder) - 1))
            Return sFolder
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CustomReportsFolder")
            Return String.Empty
        End Try
    End Function

    Public Shared Function ScreenshotsFolder() As String
        Try
            Dim sFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Welsanex Point Of Sale\Screenshots\"
            If IO.Directory.Exists(Strings.Left(sFolder, Strings.Len(sFolder) - 1)) = False Then IO.Directory.CreateDirectory(Strings.Left(sFolder, Strings.Len(sFolder) - 1))
            Return sFolder
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ScreenshotsFolder")
            Return String.Empty
        End Try
    End Function

    Public Shared Function LicFileFolder() As String
        ' Starts empty, so a failure inside GetFolderPath leaves an empty string to return.
        Dim sFolder = String.Empty
        Try
            sFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Welsanex Point Of Sale\XML\"
            If IO.Directory.Exists(Strings.Left(sFolder, Strings.Len(sFolder) - 1)) = False Then IO.Directory.CreateDirectory(Strings.Left(sFolder, Strings.Len(sFolder) - 1))
        Catch
        End Try
        ' If only the directory creation failed, the full path is still returned, and that folder
        ' may not exist.
        Return sFolder
    End Function
    Public Shared Function DeliveryMapFolder() As String
        Try
            ' Resolves to the same Data\Temp folder as TempFolder.
            Dim sFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Welsanex Point Of Sale\Data\Temp\"
            If IO.Directory.Exists(Strings.Left(sFolder, Strings.Len(sFolder) - 1)) = False Then IO.Directory.CreateDirectory(Strings.Left(sFolder, Strings.Len(sFolder) - 1))
            Return sFolder
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeliveryMapFolder")
            Return String.Empty
        End Try
    End Function

    Public Shared Function TempFolder() As String
        Try
            Dim sFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Welsanex Point Of Sale\Data\Temp\"
            If IO.Directory.Exists(Strings.Left(sFolder, Strings.Len(sFolder) - 1)) = False Then IO.Directory.CreateDirectory(Strings.Left(sFolder, Strings.Len(sFolder) - 1))
            Return sFolder
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "TempFolder")
            Return String.Empty
        End Try
    End Function

End Class
