''' <summary>
''' Station settings kept in the registry under GeneralSettings.
''' </summary>
Public Class Settings

    ''' <summary>
    ''' True only when the stored value is "1"; a missing value reads as off.
    ''' </summary>
    Public Shared ReadOnly Property TextToSpeechEnabled As Boolean
        Get
            Try
                Return RegistryHelpers.RegRead("GeneralSettings", "TextToSpeechEnabled") = "1"
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, "TextToSpeechEnabled")
                Return False
            End Try
        End Get
    End Property

End Class
