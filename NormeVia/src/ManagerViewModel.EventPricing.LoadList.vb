' Fetches the event pricing list, splits it into manual and automatic collections, and records the
' enabled manual event and its name. GetEventPricing must refill EventPricingManual before
' SetEventPricingText searches it. Each method logs any exception instead of raising it.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports NormeVia.ViewModels

Partial Public Class ManagerViewModel
	Inherits NormeVia.ViewModels.Base.BaseViewModel

	Private Sub GetEventPricing()
		Try
			' Blocks the caller until the list arrives.
			Dim list As IEnumerable(Of EventPricing) = Task.Run(Async Function()
																   Return Await HttpClient.EventPricingList
															   End Function).Result

			'manual
			EventPricingManual = New ObservableCollection(Of EventPricing)
			For Each it In list
				If it.SpecialType = 0 And it.ShowOnManagerScreen Then
					EventPricingManual.Add(it)
				End If
			Next
			'end manual

			'auto
			EventPricingAutomatic = New ObservableCollection(Of EventPricing)
			For Each it In list
				' A nonzero SpecialType converts to True, so every special event lands here.
				If it.SpecialType Then
					EventPricingAutomatic.Add(it)
				End If
				' If several manual events are enabled, the last one wins. If none is, the
				' previous ID stays.
				If Not it.Disable And it.SpecialType = 0 Then EventPricingSelectedID = it.EventId
			Next
			'end auto

			SetEventPricingText()

		Catch ex As Exception
			SettingsHelpers.ErrorLog.WriteErrorLog(ex)
		End Try
	End Sub

	''' <summary>
	''' Shows the name of the manual event that is on, or nothing when none is.
	''' </summary>
	Private Sub SetEventPricingText()
		Try
			Dim selectedEvent As EventPricing = EventPricingManual.FirstOrDefault(Function(x) x.EventId = EventPricingSelectedID)
			EventPricingSelectedText = If(selectedEvent Is Nothing, String.Empty, selectedEvent.EventName)
		Catch ex As Exception
			SettingsHelpers.ErrorLog.WriteErrorLog(ex)
		End Try
	End Sub


End Class
