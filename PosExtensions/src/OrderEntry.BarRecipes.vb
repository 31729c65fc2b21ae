' Builds the drink glass list by looking up glass ids 1 through 45 in order; if any lookup fails,
' the error is logged and Nothing is returned.
Imports LormeTia
Imports SettingsHelpers

Partial Public Class OrderEntry
    Public Shared Function DrinkGlassesList() As List(Of DrinkGlassInfo)
        Try
            Dim GlassList As New List(Of DrinkGlassInfo)

            For Glass_id As Integer = 1 To 45
                GlassList.Add(DrinkGlassInfoFromID(Glass_id))
            Next

            Return GlassList

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
