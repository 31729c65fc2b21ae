' Copies the embedded resource "PosExtensions.<reportName>.xml" from this assembly into the
' standard reports folder, replacing any existing file. Errors, including a missing resource, are
' logged and swallowed.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Net.Mail
Partial Public Class StandardReports

    Public Sub WriteStandardReportToDisk(reportName As String)
        Try
            Dim OutPutPath = SettingsHelpers.Folders.StandardReportsFolder & reportName & ".xml"

            Dim t = Reflection.Assembly.GetAssembly(Me.GetType()).GetManifestResourceStream("PosExtensions." & reportName & ".xml")
            Dim sr = New StreamReader(t)
            Dim fs = New FileStream(OutPutPath, FileMode.Create)
            Try
                ' Copies exactly t.Length bytes, one ReadByte per pass, and FileMode.Create
                ' truncates any earlier file.
                For index As Long = 0 To t.Length - 1
                    fs.WriteByte(CType(t.ReadByte(), Byte))
                Next
            Finally
                fs.Close()
                fs.Dispose()
            End Try

            t.Dispose()
            sr.Dispose()

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

   
End Class
