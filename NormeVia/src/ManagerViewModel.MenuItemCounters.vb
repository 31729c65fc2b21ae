' Runs the manager screen's menu item counter panel and cash drop keypad. It turns button ids into
' visibility flags, typed quantities and server calls through HttpClient. Entering a counter
' quantity builds a MenuItemCounter from the selected item id and the typed digits, then sends it
' with UpdateMenuItemCounter; the same call deletes a counter when Delete is set. Each counter
' change is followed by a GetMenuItemCountersMessage through WeakReferenceMessenger, and
' GetMenuItemCounters rebuilds the counter list and the list of regular items that can still get a
' counter. Each handler catches exceptions and writes them to ErrorLog instead of passing them to
' the caller.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.OrderEntry
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions
Imports SettingsHelpers

Partial Public Class ManagerViewModel
    Inherits BaseViewModel


    ''' <summary>
    ''' Matches the id case-insensitively. "newmenuitemcounter" resets the selection and the typed
    ''' quantity before showing the panel, so an earlier entry does not carry over. Unknown ids do
    ''' nothing.
    ''' </summary>
    Private Async Function MenuItemCountersButtonClicked(id As String) As Task

        Try
            Select Case id.ToLower
                Case "newmenuitemcounter"
                    SelectedMenuItemCounterItemId = 0
                    SelectedMenuItemCounterQuantity = ""
                    MenuCounterQuantityErrorVisible = False
                    NewMenuItemCounterVisible = True
                Case "newmenuitemcountercancel"
                    NewMenuItemCounterVisible = False
                Case "showclearmenuitemcountersconfirm"
                    ClearMenuItemCountersVisible = True
                Case "clearmenuitemcounterscancel"
                    ClearMenuItemCountersVisible = False
                Case "clearmenuitemcounters"

                    ' If the server reports failure the confirm panel stays open; only on success
                    ' is a refresh requested and the panel closed.
                    If Await HttpClient.ClearMenuItemCounters Then
                        WeakReferenceMessenger.Default.Send(New GetMenuItemCountersMessage)
                        ClearMenuItemCountersVisible = False
                    End If
            End Select

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Keypad handler for the counter quantity. The id must parse as an integer, otherwise CInt
    ''' throws and the exception is logged.
    ''' </summary>
    Private Async Function MenuItemCounterQtyClicked(id As String) As Task

        Try
            MenuCounterQuantityErrorVisible = False

            Select Case CInt(id)
                Case 0 To 9
                    ' Digits are appended up to three characters, so the largest quantity is 999
                    ' and a fourth press is ignored.
                    If Len(SelectedMenuItemCounterQuantity) < 3 Then
                        SelectedMenuItemCounterQuantity = SelectedMenuItemCounterQuantity & id
                    End If
                Case 88 'x
                    If Len(SelectedMenuItemCounterQuantity) > 0 Then
                        SelectedMenuItemCounterQuantity = Left(SelectedMenuItemCounterQuantity, Len(SelectedMenuItemCounterQuantity) - 1)
                    End If
                Case 100 'd

                    ' An empty or zero quantity such as "0" or "000" shows the error instead of
                    ' saving. OrElse keeps CInt from running on an empty string.
                    If Len(SelectedMenuItemCounterQuantity) = 0 OrElse CInt(SelectedMenuItemCounterQuantity) = 0 Then
                        MenuCounterQuantityErrorVisible = True
                        Exit Function
                    End If
                    ' Start and current quantity both begin at the entered value, so "25" gives 25
                    ' and 25.
                    Dim counter As New MenuItemCounter With {.StartQuantity = CInt(SelectedMenuItemCounterQuantity), .CurrentQuantity = CInt(SelectedMenuItemCounterQuantity),
                        .ItemId = SelectedMenuItemCounterItemId, .Delete = False}

                    Dim rtn = Await HttpClient.UpdateMenuItemCounter(counter)
                    ' Only a return above zero counts as success; otherwise the entry panel stays
                    ' open with the typed value.
                    If rtn > 0 Then
                        WeakReferenceMessenger.Default.Send(New GetMenuItemCountersMessage)
                        NewMenuItemCounterVisible = False
                    End If
            End Select


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Deletion reuses UpdateMenuItemCounter with Delete set on the passed object, so the caller's
    ''' instance is changed. The refresh is requested whatever the call returns.
    ''' </summary>
    Public Async Function DeleteMenuItemCounter(menuItemCounter As MenuItemCounter) As Task
        Try
            menuItemCounter.Delete = True
            Await HttpClient.UpdateMenuItemCounter(menuItemCounter)
            WeakReferenceMessenger.Default.Send(New GetMenuItemCountersMessage)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function CashDropNumberPadButtonClicked(ButtonId As Integer) As Task

        Try

            CashDropErrorVisible = False

            Select Case ButtonId
                Case 0 To 9
                    Dim strvalue As String = String.Empty
                    ' Digits are refused once the text reaches _numberPadInputLimit characters.
                    If Len(CashDropText) >= _numberPadInputLimit Then
                        Exit Function
                    End If

                    strvalue = _CashDropText & ButtonId.ToString
                    ' The text plus the new digit goes to CurrencyField with the digit's character
                    ' code (48 plus the digit, e.g. 53 for 5), and the result replaces
                    ' CashDropText.
                    CashDropText = _settleScreenClasses.CurrencyField(strvalue, ButtonId + 48, False)

                Case 99 'clear
                    CashDropText = String.Empty

                Case 100 'enter

                    ' IsNumeric is False for an empty field too, so pressing enter with nothing
                    ' typed also shows the error.
                    If Not IsNumeric(CashDropText) Then
                        CashDropErrorVisible = True
                        Exit Function
                    End If


                    ' CashDropToAdd is filled in place with the user, amount and station, then
                    ' AddCashDrop is awaited and the text cleared.
                    With CashDropToAdd
                        .UserId = CurrentUser.UserId
                        .Amount = CDbl(CashDropText)
                        .PosStationId = Utilities.MiscUtilities.GetPosStationId()

                    End With

                    Await AddCashDrop()
                    CashDropText = String.Empty

                Case Else

            End Select


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds both lists from the order entry view model's regular items, sorted by name, and
    ''' from the server's counters.
    ''' </summary>
    Public Async Function GetMenuItemCounters() As Task
        Try

            Dim regularSorted = Ioc.Default.GetRequiredService(Of OrderEntryViewModel)().RegularMenuItems.OrderBy(Function(x) x.ItemName)
            RegularMenuItemsSorted = New ObservableCollection(Of RegularMenu)(regularSorted)
            MenuItemCounters = New ObservableCollection(Of MenuItemCounter)(Await HttpClient.GetMenuItemCounters)

            'remove counter items from sorted list
            For Each regular In RegularMenuItemsSorted.ToList()
                ' Regular items that already have a counter are removed, leaving only items that
                ' can get a new one. Looping over a ToList copy lets Remove run during the loop.
                For Each itemCounter In MenuItemCounters
                    If regular.RegularItemId = itemCounter.ItemId Then
                        RegularMenuItemsSorted.Remove(regular)
                    End If
                Next
            Next

            For Each counter In MenuItemCounters
                ' Names come from regularSorted, which still holds every item; a counter whose
                ' item id is absent gets Nothing.
                counter.ItemName = (From x In regularSorted Where x.RegularItemId = counter.ItemId Select x.ItemName).FirstOrDefault
            Next


        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


End Class
