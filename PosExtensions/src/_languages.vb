' Reads the current language id from saved settings and loads every language from the database
' sorted by name; each method logs any exception and returns a fallback (0 or Nothing) instead of
' throwing.
Imports LormeTia
Imports System.Data.Entity
Imports SettingsHelpers

Public Class cTranslation
  Public Property EnglishText As String
  Public Property ForeignText As String
  Public Property LanguageID As Integer
End Class

Public Class _Languages

  Public Shared Function LanguageID() As Integer
    Try

      Return RegistryHelpers.RegRead("GeneralSettings", "LanguageId")
    Catch ex As Exception
      WriteErrorLog(ex)
      Return 0

    End Try
  End Function

  Public Shared Async Function LanguageList() As Task(Of IEnumerable(Of Language))
    Try
      Using dbs As New AppDBContext
        ' Awaiting ToListAsync inside the Using runs the query before the context is disposed.
        Return Await dbs.Languages.OrderBy(Function(x) x.LanguageName).ToListAsync
      End Using
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Callers must check for Nothing.
      Return Nothing
    End Try
  End Function

End Class
