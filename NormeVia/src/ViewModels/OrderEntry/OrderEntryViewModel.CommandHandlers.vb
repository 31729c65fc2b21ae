' Handlers for command parameters: each converts the untyped value with CInt or CStr and awaits
' the matching typed async method. Each is an Async Sub, so whoever invokes it cannot await it or
' catch its exceptions.
Option Strict On
Imports LormeTia
Imports NormeVia.Helper
Imports NormeVia.ViewModels.Base
Imports ZenraRexEnums
Imports CloudClient.Classes

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel


    Private Async Sub RemovedItemReasonClicked(ByVal ReasonId As Object)
        ' CInt turns either a string "3" or a boxed 3 into 3; a value that cannot convert throws
        ' before anything is awaited.
        Await Me.RemovedItemReasonClicked(CInt(ReasonId))
    End Sub

    Private Async Sub ItemQtyButtonClicked(ByVal PrepType As String)
        Await Me.ItemQtyClicked(PrepType)
    End Sub

    Private Async Sub GuestCheckButtonSelected(ByVal guestName As String)
        Await GuestCheckButtonClicked(guestName)
    End Sub

    Private Async Sub AddRegularMenuItem(ByVal ID As Object)
        ' While AddRegularMenuItemInProgress is True, a repeated tap is dropped rather than
        ' starting a second add.
        If AddRegularMenuItemInProgress = False Then
            Await AddRegularMenuItemAsync(CInt(ID), False, False)
        End If
    End Sub

    Private Async Sub AddBarMenuItem(ByVal ID As Object)
        Await AddBarMenuItem(CInt(ID))
    End Sub

    Private Async Sub MenuCategorySelected(ByVal menuID As Object)
        ' Passing an Integer selects the Integer overload instead of calling this Object handler
        ' again.
        Await MenuCategorySelected(CInt(menuID))
    End Sub

    Private Async Sub AddRegularMenuModifier(ID As Object)

        Await AddRegularMenuModifier(CInt(ID))

    End Sub

    Private Async Sub ChangeGuestName(guestNumber As Object)

        Await ChangeGuestName(CInt(guestNumber))

    End Sub

    Private Async Sub LineItemDiscountClicked(Value As Object)

        Await LineItemDiscountClicked(CStr(Value))
    End Sub

    Private Async Sub ManualCreditTransaction(parameter As Object)

        Await ManualCreditTransactionProcess()

    End Sub
End Class

End Namespace
