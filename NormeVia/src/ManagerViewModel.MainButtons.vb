' Forwards a button chosen by its id to the main button handler, and logs any exception instead of
' passing it to the caller.
Imports PosExtensionsStandard

Imports System.Threading.Tasks

Imports LormeTia

Partial Public Class ManagerViewModel

#Region "Button Handling"

  Public Async Function SelectButtonById(buttonId As String) As Task

    Try
      Await MainButtonClicked(buttonId)
    Catch ex As Exception

      SettingsHelpers.ErrorLog.WriteErrorLog(ex)
    End Try
  End Function
#End Region


#Region "Setting Pages"
#End Region

End Class
