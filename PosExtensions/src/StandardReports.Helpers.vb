' Builds report file paths from a report name and moves custom report XML between a disk folder
' and the ReportDefinitions table. WriteCustomReportsToDisk empties the custom reports folder,
' using DeleteAllFilesInFolder recursively, then writes one .xml file per definition, named by its
' ButtonText. SaveCustomReportsToDatabase goes the other way: it matches each file name, minus
' .xml, to a row's ButtonText. Every method logs and swallows its own exceptions, and the path
' builders then return an empty string.
Imports LormeTia
Imports System.Data.Entity
Imports CommunityToolkit.Mvvm


Partial Public Class StandardReports


    Public Shared Function CustomReportPathFromName(reportDefinition As String) As String
        Try
            ' Concatenates with no separator added, so the folder string must supply any trailing
            ' separator; for example, the name Sales gives the folder followed by Sales.xml.
            Return SettingsHelpers.Folders.CustomReportsFolder() & reportDefinition & ".xml"
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)

            Return String.Empty
        End Try
    End Function

    Public Shared Sub DeleteAllFilesInFolder(folderPath As String)
        Try
            Dim baseFolder As New System.IO.DirectoryInfo(folderPath)
            For Each f As System.IO.FileInfo In baseFolder.GetFiles
                f.Delete()
            Next

            'Recurse Through SubDirectories
            For Each d As System.IO.DirectoryInfo In baseFolder.GetDirectories()
                ' Emptying the subfolder first is required, because DirectoryInfo.Delete() without
                ' the recursive flag only removes an empty directory.
                DeleteAllFilesInFolder(d.FullName)
                d.Delete()
            Next
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Public Shared Sub SaveCustomReportsToDatabase()
        Try
            Dim di As New System.IO.DirectoryInfo(SettingsHelpers.Folders.CustomReportsFolder)

            For Each fi As System.IO.FileInfo In di.GetFiles()
                Dim dbc As SqlClient.SqlConnection
                ' Only updates existing rows, so a file whose name matches no ButtonText affects
                ' zero rows and raises no error.
                Dim sql = "Update ReportDefinitions Set ReportDefinition=@Report Where ButtonText=@ButtonText"

                Using FS = New System.IO.FileStream(SettingsHelpers.Folders.CustomReportsFolder.ToString & fi.Name.ToString, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                    Dim data(FS.Length - 1) As Byte
                    FS.Read(data, 0, FS.Length)
                End Using

                dbc = New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                Using dbc
                    dbc.Open()
                    Using cmd = New SqlClient.SqlCommand(sql, dbc)

                        ' The column receives the file's text, not the bytes read above.
                        Dim reportDefinitionString = System.IO.File.ReadAllText(fi.FullName)
                        cmd.Parameters.AddWithValue("@Report", reportDefinitionString)
                        ' Replace strips every ".xml" occurrence, not only the extension; for
                        ' example, Sales.xml becomes Sales.
                        cmd.Parameters.AddWithValue("@ButtonText", fi.Name.Replace(".xml", ""))

                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            Next
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


    Public Shared Function StandardReportPathFromName(reportDefinition As String) As String
        Try
            Return SettingsHelpers.Folders.StandardReportsFolder.ToString & reportDefinition.ToString & ".xml"
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)

            Return String.Empty
        End Try
    End Function

    Public Shared Sub WriteCustomReportsToDisk(reportDefinitions As List(Of ReportDefinition))
        Dim outfile As System.IO.StreamWriter
        Try
            Using db As New AppDBContext()
                'Write Out To Disk
                Using outfile
                    'Remove old Files
                    DeleteAllFilesInFolder(SettingsHelpers.Folders.CustomReportsFolder.ToString())

                    ' Definitions sharing a ButtonText write to the same file, and the last one
                    ' written wins.
                    For Each rptBlock In reportDefinitions
                        'Write files
                        outfile = New System.IO.StreamWriter(SettingsHelpers.Folders.CustomReportsFolder & rptBlock.ButtonText & ".xml")
                        Using outfile
                            outfile.Write(rptBlock.ReportDefinition1)
                            outfile.Close()
                        End Using
                    Next

                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
End Class
