' Builds the order-entry screen's menu, misc-item and modifier state on the view model.
' GetMenuCategoriesVisible keeps the categories that are open at the current time and weekday. The
' misc-item part tracks which prep printers and which tax rate are chosen, and packs the printers
' into a 12-character flag string. GetModifiers lays out an item's modifier group headers, then
' calls ModifierGroupSelected for the first group. That call loads the group's modifiers and
' levels, then highlights modifiers already on the selected order item. Each method logs any
' exception and returns without rethrowing.
Imports System.Collections.Concurrent
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions.Utilities.SettingsUtility
Imports PosExtensions.Utilities
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
	Inherits NormeVia.ViewModels.Base.BaseViewModel

	Public Sub GetMenuCategoriesVisible()
		Try
			Dim visibleCategories As List(Of MenuCategory) = New List(Of MenuCategory)

			For Each menuCategory In MenuCategories
				' A category is kept only when the current time falls inside its
				' TimeSpanOn/TimeSpanOff window and its flag for today's weekday is set.
				If "0" <> "1" AndAlso MiscUtilities.IsInTimeRange(menuCategory.TimeSpanOn, menuCategory.TimeSpanOff) AndAlso MenuCategoryWeekdayConverter(menuCategory) Then
					visibleCategories.Add(menuCategory)
				End If
			Next

			' The whole queue is replaced with a new snapshot instead of being changed in place.
			MenuCategoriesVisible = New ConcurrentQueue(Of MenuCategory)(visibleCategories)
			visibleCategories = Nothing

		Catch ex As Exception
			' If the loop fails, MenuCategoriesVisible keeps its previous contents because the
			' assignment above is never reached.
			ex.WriteErrorLog
		End Try
	End Sub

	''' <summary>
	''' Maps DayOfWeek onto the category flags: Sunday reads Day1 and Saturday reads Day7. A null
	''' flag counts as False. If an exception occurs, it returns True, so the category stays
	''' visible.
	''' </summary>
	Private Function MenuCategoryWeekdayConverter(menuCategory As MenuCategory) As Boolean
		Try
			Select Case DateTime.Now.DayOfWeek
				Case DayOfWeek.Sunday
					Return menuCategory.Day1.GetValueOrDefault
				Case DayOfWeek.Monday
					Return menuCategory.Day2.GetValueOrDefault
				Case DayOfWeek.Tuesday
					Return menuCategory.Day3.GetValueOrDefault
				Case DayOfWeek.Wednesday
					Return menuCategory.Day4.GetValueOrDefault
				Case DayOfWeek.Thursday
					Return menuCategory.Day5.GetValueOrDefault
				Case DayOfWeek.Friday
					Return menuCategory.Day6.GetValueOrDefault
				Case DayOfWeek.Saturday
					Return menuCategory.Day7.GetValueOrDefault
				Case Else
					Return False
			End Select
		Catch ex As Exception
			ex.WriteErrorLog
			Return True
		End Try
	End Function

	Private Function MiscItemPrepPrinters() As String
		Try
			Dim rBin As String = ""

			' Character x is "1" when a selected entry has PrepPrinterId x; selected ids
			' 1 and 3 give "101000000000". Id 0 and ids above 12 leave no mark.
			For x As Integer = 1 To 12
				' Runs one Count pass over MiscPrepPrinters for each of the twelve positions.
				Dim count = Aggregate p In Me.MiscPrepPrinters Where p.PrepPrinterId = x AndAlso p.IsSelected Into printerCount = Count()
				rBin &= If(count > 0, "1", "0")
			Next

			Return rBin
		Catch ex As Exception
			ex.WriteErrorLog
			' On failure, all twelve positions read as not selected.
			Return "000000000000"
		End Try
	End Function


	''' <summary>
	''' Entry 0 is selected exactly when no other entry is selected. Any nonzero id, including a
	''' negative one, is treated as True by the If. That id is toggled, and then entry 0 is
	''' recomputed. For example, with only 0 selected, clicking 3 turns 3 on and 0 off; clicking 3
	''' again gives a count of 0, so 0 turns back on. Clicking 0 clears every other entry.
	''' </summary>
	Private Sub MiscPrepPrinterClicked(prepPrinterId As Integer)
		Try
			If (prepPrinterId) Then
				' First throws when no entry has this id; the exception is logged and nothing else
				' changes.
				Dim printer = (From p In Me.MiscPrepPrinters Where p.PrepPrinterId = prepPrinterId).First
				printer.IsSelected = Not printer.IsSelected
				Dim selectedPrinterCount = (From p In Me.MiscPrepPrinters Where p.PrepPrinterId <> 0 AndAlso p.IsSelected = True).Count
				Me.MiscPrepPrinters.Where(Function(p) p.PrepPrinterId = 0).First.IsSelected = (selectedPrinterCount = 0)
			Else
				For Each p In Me.MiscPrepPrinters
					p.IsSelected = (p.PrepPrinterId = 0)
				Next
			End If
		Catch ex As Exception
			ex.WriteErrorLog
		End Try
	End Sub

	''' <summary>
	''' Works like a radio group: only the matching tax entry stays selected. An id that matches no
	''' entry deselects all of them but is still copied to MiscItem.
	''' </summary>
	Private Sub MiscTaxRateClicked(taxRateId As Integer)
		Try
			For Each tax In Me.MiscTaxRates
				tax.IsSelected = (tax.TaxRateId = taxRateId)
			Next
			' The misc item is added at the rate chosen here.
			Me.MiscItem.TaxRateId = taxRateId
		Catch ex As Exception
			ex.WriteErrorLog
		End Try
	End Sub

#Region "Properties"
	''' <summary>
	''' The setter raises PropertyChanged only when the new value differs by Object.Equals.
	''' </summary>
	Public Property MiscItem As MiscItem
		Get
			Return _MiscItem
		End Get
		Set(ByVal value As MiscItem)
			If Object.Equals(_MiscItem, value) Then
				Return
			End If
			_MiscItem = value
			OnPropertyChanged()
		End Set
	End Property

	''' <summary>
	''' Replacing the collection notifies bindings. Changes to items inside the collection do not go
	''' through this setter.
	''' </summary>
	Public Property MiscTaxRates As ObservableCollection(Of Tax)
		Get
			Return _MiscTaxRates
		End Get
		Set(ByVal value As ObservableCollection(Of Tax))
			If Object.Equals(_MiscTaxRates, value) Then
				Return
			End If
			_MiscTaxRates = value
			OnPropertyChanged()
		End Set
	End Property

#End Region 'Properties

	''' <summary>
	''' A new MiscItem drops the TaxRateId set by MiscTaxRateClicked.
	''' </summary>
	Private Sub ResetMiscFields()
		Try
			Me.MiscItem = New MiscItem
		Catch ex As Exception
			ex.WriteErrorLog
		End Try
	End Sub

#Region "Methods"
	Private Sub GetModifiers(regularItemId As Integer)
		Try

			Me.RequiredModifierMessageVisible = False
			' In VB, CInt(True) is -1, so Abs makes mandatory rows 1 and the others 0. Sorting
			' descending puts mandatory groups first, and each part is then ordered by SortOrder.
			Dim menuModifiers = From m In modifierMap Where m.RegularItemId = regularItemId Order By [Math].Abs(CInt(m.Mandatory)) Descending, m.SortOrder
			Dim groups As New List(Of OptionalGroup)

			For Each mod1 In menuModifiers
				' Map rows whose group is absent from modifierGroups are skipped. The found group
				' object is shared, so its Mandatory flag and label fields are overwritten for the
				' current item.
				Dim group = (From g In modifierGroups Where g.OptionalGroupId = mod1.OptionalGroupId).FirstOrDefault

				If group IsNot Nothing Then
					group.Mandatory = mod1.Mandatory.GetValueOrDefault
					' Mandatory groups get a red and white "required" label, with "pick only one"
					' added when the group is exclusive. Optional exclusive groups get only the
					' pick-one text, and all other groups get an empty label.
					If mod1.Mandatory = True AndAlso group.Exclusive Then
						group.RequiredPickOneText = TT_REQUIRED & ": " & TT_PICKONLYONE
						group.RequiredBackgroundColor = "Red"
						group.RequiredTextColor = "White"
					ElseIf mod1.Mandatory = True Then
						group.RequiredPickOneText = TT_REQUIRED
						group.RequiredBackgroundColor = "Red"
						group.RequiredTextColor = "White"
					ElseIf group.Exclusive Then
						group.RequiredPickOneText = TT_PICKONLYONE
						group.RequiredBackgroundColor = "Transparent"
						group.RequiredTextColor = "Black"
					Else
						group.RequiredPickOneText = String.Empty
						group.RequiredBackgroundColor = "Transparent"
						group.RequiredTextColor = "Black"
					End If

					groups.Add(group)
				End If
			Next

			Me.ModifierGroupHeaders = New ObservableCollection(Of OptionalGroup)(groups)
			RegularMenuItemModifierGroupsSelected = ModifierGroupsOfItem(groups)
			groups = Nothing
			' The header grid has at most 2 columns. When there are more than 3 headers, rows are
			' count/3 rounded by CInt. For example, 5 groups give CInt(1.67) = 2 rows, 7 groups
			' give CInt(2.33) = 2 rows, and 3 groups give 2 columns and 1 row.
			ModifierHeadersGridColumns = If(ModifierGroupHeaders.Count > 2, 2, ModifierGroupHeaders.Count)
			ModifierHeadersGridRows = If(ModifierGroupHeaders.Count > 3, CInt(ModifierGroupHeaders.Count / 3), 1)
			' Opens the first header's group. With no headers, group id 0 is loaded instead.
			Me.ModifierGroupSelected((From p In Me.ModifierGroupHeaders Select p.OptionalGroupId).DefaultIfEmpty(0).FirstOrDefault)
			WeakReferenceMessenger.Default.Send(New ScrollToTopModifierGroups())

		Catch ex As Exception
			ex.WriteErrorLog
		End Try
	End Sub

	''' <summary>
	''' Sets the selected group and its modifiers, then rebuilds the level list. Each of the group's
	''' five level slots is used only when it holds a positive id.
	''' </summary>
	Private Sub ModifierGroupSelected(modifierGroupId As Integer)
		Try
			Me.SelectedModifierGroup = (From omg In modifierGroups Where omg.OptionalGroupId = modifierGroupId).FirstOrDefault
			SelectedModifiers = New ObservableCollection(Of _Optional)(From mod1 In modifiers Where mod1.OptionalGroupId = modifierGroupId)
			Dim levels As New List(Of OptionalLevel)

			' Populate the levels
			If SelectedModifierGroup IsNot Nothing Then
				If SelectedModifierGroup.OptionalLevel1.HasValue AndAlso SelectedModifierGroup.OptionalLevel1.GetValueOrDefault() > 0 Then
					Dim level = (From l In modifierLevels Where l.OptionalLevelId = SelectedModifierGroup.OptionalLevel1).FirstOrDefault
					' Each included level has its button colors restored to the originals and
					' receives a new OptionalLevelGuid on every selection.
					level.dnButtonBackground = level.OriginaldnButtonBackground
					level.dnButtonForeground = level.OriginaldnButtonForeground
					level.OptionalLevelGuid = Guid.NewGuid.ToString
					levels.Add(level)
				End If
				If SelectedModifierGroup.OptionalLevel2.HasValue AndAlso SelectedModifierGroup.OptionalLevel2.GetValueOrDefault() > 0 Then
					Dim level = (From l In modifierLevels Where l.OptionalLevelId = SelectedModifierGroup.OptionalLevel2).FirstOrDefault
					level.dnButtonBackground = level.OriginaldnButtonBackground
					level.dnButtonForeground = level.OriginaldnButtonForeground
					level.OptionalLevelGuid = Guid.NewGuid.ToString
					levels.Add(level)
				End If
				If SelectedModifierGroup.OptionalLevel3.HasValue AndAlso SelectedModifierGroup.OptionalLevel3.GetValueOrDefault() > 0 Then
					Dim level = (From l In modifierLevels Where l.OptionalLevelId = SelectedModifierGroup.OptionalLevel3).FirstOrDefault
					level.dnButtonBackground = level.OriginaldnButtonBackground
					level.dnButtonForeground = level.OriginaldnButtonForeground
					level.OptionalLevelGuid = Guid.NewGuid.ToString
					levels.Add(level)
				End If
				If SelectedModifierGroup.OptionalLevel4.HasValue AndAlso SelectedModifierGroup.OptionalLevel4.GetValueOrDefault() > 0 Then
					Dim level = (From l In modifierLevels Where l.OptionalLevelId = SelectedModifierGroup.OptionalLevel4).FirstOrDefault
					level.dnButtonBackground = level.OriginaldnButtonBackground
					level.dnButtonForeground = level.OriginaldnButtonForeground
					level.OptionalLevelGuid = Guid.NewGuid.ToString
					levels.Add(level)
				End If
				If SelectedModifierGroup.OptionalLevel5.HasValue AndAlso SelectedModifierGroup.OptionalLevel5.GetValueOrDefault() > 0 Then
					Dim level = (From l In modifierLevels Where l.OptionalLevelId = SelectedModifierGroup.OptionalLevel5).FirstOrDefault
					level.dnButtonBackground = level.OriginaldnButtonBackground
					level.dnButtonForeground = level.OriginaldnButtonForeground
					level.OptionalLevelGuid = Guid.NewGuid.ToString
					levels.Add(level)
				End If
			End If
			' Create a new collection to force refresh.
			Me.SelectedModifierLevels = New ObservableCollection(Of OptionalLevel)(levels)
			levels = Nothing

			' This must run after SelectedModifiers is assigned above, because it recolors the
			' items in that collection.
			Me.SetSelectedModifierButtons()
			WeakReferenceMessenger.Default.Send(New ScrollToTopModifierItems())
		Catch ex As Exception
			ex.WriteErrorLog
		End Try
	End Sub


	''' <summary>
	''' Clears selection and restores the original colors on the levels currently shown.
	''' </summary>
	Private Sub ResetModifierLevelsNew()
		Try
			For Each level In Me.SelectedModifierLevels
				level.IsSelected = False
				level.dnButtonBackground = level.OriginaldnButtonBackground
				level.dnButtonForeground = level.OriginaldnButtonForeground
			Next
		Catch ex As Exception
			ex.WriteErrorLog
		End Try
	End Sub


	''' <summary>
	''' Resets every shown modifier, then paints red on white those whose RowGuid text equals a
	''' ModifierGuid on the selected order item. If SelectedOrderItem is missing, the reset still
	''' happens before the error is logged.
	''' </summary>
	Private Sub SetSelectedModifierButtons()
		Try
			ResetModifierButtonColors()
			For Each tickdet In SelectedOrderItem.Modifiers
				For Each selectedMod In SelectedModifiers
					If tickdet.ModifierGuid = selectedMod.RowGuid.ToString Then
						selectedMod.dnButtonBackground = "Red"
						selectedMod.dnButtonForeground = "White"
					End If
				Next
			Next
		Catch ex As Exception
			ex.WriteErrorLog
		End Try
	End Sub

	''' <summary>
	''' Restores each shown modifier's button colors from its Originaldn values.
	''' </summary>
	Private Sub ResetModifierButtonColors()
		Try
			For Each selectedMod In SelectedModifiers
				selectedMod.dnButtonBackground = selectedMod.OriginaldnButtonBackground
				selectedMod.dnButtonForeground = selectedMod.OriginaldnButtonForeground
			Next
		Catch ex As Exception
			ex.WriteErrorLog
		End Try
	End Sub

#End Region 'Methods

#Region "Properties"


#End Region 'Properties


End Class
End Namespace
