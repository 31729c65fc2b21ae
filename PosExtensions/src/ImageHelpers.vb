' Reads an image embedded in the executing assembly as a manifest resource and returns its bytes,
' with Nothing standing for a missing resource or any logged failure.
Imports SettingsHelpers

Public Class ImageHelpers

    Public Shared Function DefaultAndroidLoginImage() As Byte()
        Try
            Return ExtractResource("PosExtensions.welsanexLogoAndroid.png")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Private Shared Function ExtractResource(ByVal filename As String) As Byte()
        Try
            Using resFilestream As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().
                                              GetManifestResourceStream(filename)
                If resFilestream Is Nothing Then Return Nothing
                ' VB array bounds are inclusive, so a 10-byte stream gives ba(9), which holds
                ' exactly 10 elements.
                Dim ba(resFilestream.Length - 1) As Byte
                resFilestream.Read(ba, 0, ba.Length)
                Return ba
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
