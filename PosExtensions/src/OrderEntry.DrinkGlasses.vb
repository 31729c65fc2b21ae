Imports LormeTia

Partial Public Class OrderEntry

    ''' <summary>
    ''' The drink glass with the given id (1 to 45), named after its number. No vector image is
    ''' shipped for the glasses, so PathData stays empty and the glass shows by name.
    ''' </summary>
    Public Shared Function DrinkGlassInfoFromID(glassId As Integer) As DrinkGlassInfo
        Try
            Return New DrinkGlassInfo With {.ID = glassId, .Name = "Glass " & glassId.ToString, .PathData = String.Empty}
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DrinkGlassInfoFromID")
            Return Nothing
        End Try
    End Function

End Class
