' Toggles manual event pricing: every pricing row of special type 0 is disabled, then the clicked
' event is enabled unless it was already selected, which clears the selection.
Imports System.Threading.Tasks
Imports LormeTia
Imports PosExtensionsStandard


Partial Public Class ManagerViewModel
  Inherits ViewModels.Base.BaseViewModel

  Private Async Function EventPriceManualButtonClicked(eventId As Integer) As Task
    Try
      Await Dataservice.SqlExecute("Update EventPricing Set Disable = 1 Where SpecialType = 0")
      ' Clicking the selected event again turns it off.
      If EventPricingSelectedID = eventId Then
        EventPricingSelectedID = 0
      Else
        Await Dataservice.SqlExecute("Update EventPricing Set Disable = 0 Where EventId = @key", New With {.key = eventId})
        EventPricingSelectedID = eventId
      End If
      GetEventPricing()
    Catch ex As Exception
      SettingsHelpers.ErrorLog.WriteErrorLog(ex)
    End Try
  End Function


End Class
