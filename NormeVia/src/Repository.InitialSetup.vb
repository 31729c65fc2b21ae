' Awaits each settings load in turn, then returns True once every call has finished, or False as
' soon as any one of them throws.
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function InitialSetupRequired() As Task(Of Boolean)
        Try

            Await GetAppTheme()
            Await GetUsers()
            Await GetLanguageList()
            Await GetTranslations()
            Await GetOrderTypes()

            Await GetDeliveryMapSettings()
            Return True


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Loads after the one that failed are skipped, and the exception is only logged here.
            Return False
        End Try

    End Function
End Class
