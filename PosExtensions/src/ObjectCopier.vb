' Copies each public property of T from source to destination by reflection, except the one named
' by key, which is compared case-insensitively.
Imports SettingsHelpers.ErrorLog

Public Class ObjectCopier
    Public Shared Sub CopyValues(Of T)(source As T, destination As T, key As String)
        Try

            Dim objectType As Type = GetType(T)

            Dim properties() As Reflection.PropertyInfo = objectType.GetProperties

            For Each info As Reflection.PropertyInfo In properties

                If info.Name.ToLower = key.ToLower Then
                    Continue For
                End If

                Dim value As Object = info.GetValue(source)

                ' Any getter or setter exception, such as one from a read-only property, is logged
                ' and stops the loop, so properties copied before it stay copied.
                info.SetValue(destination, value)

            Next

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

End Class
