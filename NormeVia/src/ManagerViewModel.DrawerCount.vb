' Keeps a manager's cash drawer count in ActiveCashDrawerInfo, fed by an on-screen number pad that
' switches among four sections: currency, coin, checks and gift certificates. Pad presses go
' through DrawerCountNumberPadButtonClicked, which edits the amount and ID text, stores entries on
' Enter and selects sections, while the delete handlers remove listed checks or certificates by
' ItemGuid. After any change to the stored values, SetDrawerCount must run before
' SetDrawerCountColors, because the header compares the freshly summed totals with the expected
' cash in drawer. SetDrawerCountTextFields restyles the input fields and pad header from the
' shared selection flags, and ResetDrawerCountFields clears those flags before a section is
' chosen.
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions
Imports Microsoft.VisualBasic
Imports Xamarin.Forms
Partial Public Class ManagerViewModel
    Inherits Global.NormeVia.ViewModels.Base.BaseViewModel

#Region "  Properties "

    ''' <summary>
    ''' Sums the amounts of every listed check and gift certificate into their totals, then sets
    ''' DrawerCount to currency plus coin plus both totals; for example checks of 20 and 30, one
    ''' certificate of 10, currency 100 and coin 5.25 give totals of 50 and 10 and a DrawerCount of
    ''' 165.25.
    ''' </summary>
    Private Sub SetDrawerCount()
        Try
            Dim count As Double = 0
            With ActiveCashDrawerInfo
                For Each Check As DrawerCountChecks In ActiveCashDrawerInfo.DrawerCountChecks
                    count += Check.Amount
                Next
                .DrawerCountChecksTotal = count
                ' Resets the running sum so the certificate total does not include the check
                ' amounts.
                count = 0
                For Each GCert As DrawerCountGiftCertificates In ActiveCashDrawerInfo.DrawerCountGiftCertificates
                    count += GCert.Amount
                Next
                .DrawerCountGiftCertificatesTotal = count
                .DrawerCount = .DrawerCountCurrency + .DrawerCountCoin + .DrawerCountChecksTotal + .DrawerCountGiftCertificatesTotal
            End With
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Compares the expected cash in drawer with the counted amounts and sets the header
    ''' background, foreground and text: a positive difference means short, a negative one over,
    ''' zero correct. When DrawerCountCashInDrawerVisible is false, every case shows DimGray with
    ''' the generic count text, so the difference is not revealed.
    ''' </summary>
    Private Sub SetDrawerCountColors()
        Try
            'Make sure our drawer count holds for cash in drawer screen background 
            Dim count As Double = 0
            With ActiveCashDrawerInfo
                ' Both sides are rounded to two decimals through FormatNumber before subtracting,
                ' so tiny remainders from summing Doubles do not turn a matching count into short
                ' or over; with cash in drawer 100.00 and a count of 95.50 the difference is 4.50,
                ' giving a red short header followed by 4.50 in currency format.
                count = FormatNumber(.CashInDrawer, 2) - FormatNumber(.DrawerCountChecksTotal + .DrawerCountGiftCertificatesTotal + .DrawerCountCoin + .DrawerCountCurrency, 2)
                If count > 0 Then
                    .DrawerCountHeaderBackground = If(DrawerCountCashInDrawerVisible, "Red", "DimGray")
                    .DrawerCountHeaderForeground = "White"
                    .DrawerCountHeaderText = If(DrawerCountCashInDrawerVisible, TT_DRAWERCOUNTSHORT.ToString() & " " & FormatCurrency(count).ToString(), TT_CASHDRAWERCOUNT)
                ElseIf count < 0 Then
                    .DrawerCountHeaderBackground = If(DrawerCountCashInDrawerVisible, "Yellow", "DimGray")
                    .DrawerCountHeaderForeground = If(DrawerCountCashInDrawerVisible, "Black", "White")
                    ' Math.Abs shows the overage as a positive amount, so a difference of -3 is
                    ' displayed as 3 in currency format.
                    .DrawerCountHeaderText = If(DrawerCountCashInDrawerVisible, TT_DRAWERCOUNTOVER.ToString() & " " & FormatCurrency(Math.Abs(count)).ToString(), TT_CASHDRAWERCOUNT)
                Else
                    .DrawerCountHeaderBackground = If(DrawerCountCashInDrawerVisible, "Green", "DimGray")
                    .DrawerCountHeaderForeground = "White"
                    .DrawerCountHeaderText = If(DrawerCountCashInDrawerVisible, TT_DRAWERCOUNTCORRECT, TT_CASHDRAWERCOUNT)
                End If
            End With
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes A Check From The DrawerCountChecks Collection
    ''' 
    ''' Computes the new DrawerCount as well the DrawerCount Header Color/Text
    ''' by calling SetDrawerCount(),SetDrawerCountColors()
    ''' CheckGuid is used as the Unique ID
    ''' <paramref name="itemGuid"/>
    ''' </summary>
    ''' <param name="itemGuid"></param>
    ''' <remarks></remarks>
    Private Sub DrawerCountCheckDeleteClicked(ByVal itemGuid As String)
        Try
            For Each Check As DrawerCountChecks In ActiveCashDrawerInfo.DrawerCountChecks
                ' ItemGuid values come from Guid.NewGuid when an entry is added, so the first
                ' match is the item to remove; Exit For stops enumerating right after the
                ' collection changes.
                If (Check.ItemGuid = itemGuid) Then
                    ActiveCashDrawerInfo.DrawerCountChecks.Remove(Check)
                    ' Totals are recomputed before the colors because the header reads the updated
                    ' totals.
                    SetDrawerCount()
                    SetDrawerCountColors()
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Deletes A GiftCertificate From The DrawerCountGiftCertificates Collection
    ''' 
    ''' Computes the new DrawerCount as well the DrawerCount Header Color/Text
    ''' by calling SetDrawerCount(),SetDrawerCountColors()
    ''' Based on the ItemGuid Property of the DrawerCountGiftCertificates class
    ''' <paramref name="ItemGuid"/>
    ''' </summary>
    ''' <param name="ItemGuid"></param>
    ''' <remarks></remarks>
    Private Sub DrawerCountGiftCertificateDeleteClicked(ByVal ItemGuid As String)
        Try
            For Each GiftCert As DrawerCountGiftCertificates In ActiveCashDrawerInfo.DrawerCountGiftCertificates
                ' Same matching as for checks: the first certificate with this ItemGuid is removed
                ' and the loop ends at once.
                If (GiftCert.ItemGuid = ItemGuid) Then
                    ActiveCashDrawerInfo.DrawerCountGiftCertificates.Remove(GiftCert)
                    SetDrawerCount()
                    SetDrawerCountColors()
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Handles every pad button: ids 0 to 9 type a digit into the selected field, 100 is Enter, 99
    ''' Clear, 199 Backspace, and 901 to 904 select the currency, coin, checks or gift certificate
    ''' section, matching DrawerCountFields.
    ''' </summary>
    Private Sub DrawerCountNumberPadButtonClicked(ByVal ButtonId As Integer)
        Try
            ' Any press hides earlier error markers, so an error shows only until the next button.
            DrawerCountAmountErrorVisible = False
            DrawerCountIDErrorVisible = False
            Select Case ButtonId
                Case 0 To 9
                    Dim numtext As String = String.Empty
                    If (Not DrawerCountIDSelected) Then
                        ' At _numberPadInputLimit characters the digit is dropped and the amount
                        ' error is shown instead.
                        If (Len(DrawerCountAmountText) < _numberPadInputLimit) Then
                            numtext = _DrawerCountAmountText & ButtonId.ToString
                            ' ButtonId + 48 is the character code of the pressed digit, since '0'
                            ' has code 48; the appended text goes to CurrencyField, and its result
                            ' becomes the amount text.
                            DrawerCountAmountText = _settleScreenClasses.CurrencyField(numtext, ButtonId + 48, False)
                        Else
                            DrawerCountAmountErrorVisible = True
                        End If
                    Else
                        If (Len(DrawerCountIDText) < _numberPadInputLimit) Then
                            ' The ID field takes digits as typed, with no currency formatting.
                            DrawerCountIDText = DrawerCountIDText & ButtonId.ToString
                        Else
                            DrawerCountIDErrorVisible = True
                        End If
                    End If
                Case 100 'Enter Button Clicked
                    ' An amount that is not numeric, including an empty one, stores nothing: the
                    ' amount field is reselected and the error is shown.
                    If Not IsNumeric(DrawerCountAmountText) Then
                        DrawerCountAmountErrorVisible = True
                        DrawerCountIDSelected = False
                        SetDrawerCountTextFields()
                        Exit Sub
                    End If
                    If DrawerCountCurrencyVisible Then
                        ActiveCashDrawerInfo.DrawerCountCurrency = DrawerCountAmountText
                        ' After the currency is stored, the handler calls itself with the coin
                        ' section id, which resets the inputs and moves the pad to coin; entering
                        ' coin likewise moves back to currency.
                        DrawerCountNumberPadButtonClicked(DrawerCountFields.Coin)
                    ElseIf DrawerCountCoinVisible Then
                        ActiveCashDrawerInfo.DrawerCountCoin = DrawerCountAmountText
                        DrawerCountNumberPadButtonClicked(DrawerCountFields.Currency)
                    ElseIf DrawerCountChecksVisible Then
                        Dim tmpCheck As New DrawerCountChecks
                        tmpCheck.Amount = DrawerCountAmountText
                        tmpCheck.ReferenceNumber = DrawerCountIDText
                        ' A new GUID gives each check its own ItemGuid, the key
                        ' DrawerCountCheckDeleteClicked searches for; the reference number is
                        ' stored as typed, empty included.
                        tmpCheck.ItemGuid = Guid.NewGuid().ToString
                        ActiveCashDrawerInfo.DrawerCountChecks.Add(tmpCheck)
                        DrawerCountIDSelected = False
                        SetDrawerCountTextFields()
                    ElseIf DrawerCountGiftCertificatesVisible Then
                        Dim tmpGift As New DrawerCountGiftCertificates
                        tmpGift.Amount = DrawerCountAmountText
                        tmpGift.ReferenceNumber = DrawerCountIDText
                        tmpGift.ItemGuid = Guid.NewGuid().ToString
                        ActiveCashDrawerInfo.DrawerCountGiftCertificates.Add(tmpGift)
                        DrawerCountIDSelected = False
                        SetDrawerCountTextFields()
                    End If
                    ' Runs after every Enter whose amount was numeric, clearing the inputs and
                    ' then recomputing totals and header colors in that order.
                    DrawerCountAmountText = String.Empty
                    DrawerCountIDText = String.Empty
                    SetDrawerCount()
                    SetDrawerCountColors()
                Case 99 'Clear Button Clicked
                    ' Clear empties only the amount and reselects the amount field; the ID text is
                    ' kept.
                    DrawerCountAmountText = String.Empty
                    DrawerCountIDSelected = False
                    SetDrawerCountTextFields()
                Case 199 'Backspace Button Clicked
                    ' Backspace removes the last character of the ID text only, when it has any,
                    ' and selects the ID field.
                    If Len(DrawerCountIDText) > 0 Then DrawerCountIDText = Left(DrawerCountIDText, Len(DrawerCountIDText) - 1)
                    DrawerCountIDSelected = True
                    SetDrawerCountTextFields()
                Case 901
                    ' Each section id first clears all inputs and flags, then shows exactly one
                    ' section and restyles the fields for it.
                    ResetDrawerCountFields()
                    DrawerCountCurrencyVisible = True
                    SetDrawerCountTextFields()
                Case 902
                    ResetDrawerCountFields()
                    DrawerCountCoinVisible = True
                    SetDrawerCountTextFields()
                Case 903
                    ResetDrawerCountFields()
                    DrawerCountChecksVisible = True
                    SetDrawerCountTextFields()
                Case 904
                    ResetDrawerCountFields()
                    DrawerCountGiftCertificatesVisible = True
                    SetDrawerCountTextFields()
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try


    End Sub
    ''' <summary>
    ''' Sets the background color for the amount and id text fields (yellow=selected,white=not selected)
    ''' 
    ''' Sets the Number Pad Header Label Text
    ''' 
    ''' Since most buttons on the number pad function as a virtual keypad based on the selected text field
    ''' we set all the required colors and header texts depending on the curently selected text field
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetDrawerCountTextFields()
        Try
            ' The selected field is yellow and the other white, decided by DrawerCountIDSelected.
            DrawerCountAmountBackground = If(DrawerCountIDSelected, "White", "Yellow")
            DrawerCountIDBackground = If(DrawerCountIDSelected, "Yellow", "White")
            ' Currency and coin have no ID field, so the amount field stays white there.
            If DrawerCountCurrencyVisible Or DrawerCountCoinVisible Then DrawerCountAmountBackground = "White"
            If DrawerCountCoinVisible Then
                ' A zero absolute height collapses the ID row for currency and coin, while checks
                ' and certificates give it a star height to show it; if no section flag is set,
                ' row height and header text keep their previous values.
                DrawerCountIDRowHeight = New GridLength(0, GridUnitType.Absolute)
                DrawerCountNumberPadHeaderText = TT_ENTERTHECOINSTOTAL
            ElseIf DrawerCountCurrencyVisible Then
                DrawerCountIDRowHeight = New GridLength(0, GridUnitType.Absolute)
                DrawerCountNumberPadHeaderText = TT_ENTERTHECURRENCYTOTAL
            ElseIf DrawerCountChecksVisible Then
                DrawerCountIDRowHeight = New GridLength(1, GridUnitType.Star)
                DrawerCountNumberPadHeaderText = If(DrawerCountIDSelected, TT_ENTERTHECHECKID, TT_ENTERTHECHECKAMOUNT)
            ElseIf DrawerCountGiftCertificatesVisible Then
                DrawerCountIDRowHeight = New GridLength(1, GridUnitType.Star)
                DrawerCountNumberPadHeaderText = If(DrawerCountIDSelected, TT_ENTERTHEREFERENCENUMBER, TT_ENTERTHECERTIFICATEAMOUNT)
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Clears both inputs, the errors and the selection, and hides all four sections; callers that
    ''' show the pad must then set one section flag, as the 901 to 904 cases do.
    ''' </summary>
    Private Sub ResetDrawerCountFields()
        Try
            DrawerCountIDSelected = False
            DrawerCountAmountText = String.Empty
            DrawerCountIDText = String.Empty
            DrawerCountAmountErrorVisible = False
            DrawerCountIDErrorVisible = False
            DrawerCountCurrencyVisible = False
            DrawerCountCoinVisible = False
            DrawerCountChecksVisible = False
            DrawerCountGiftCertificatesVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' The pad button ids that select a drawer count section.
    ''' </summary>
    Private Enum DrawerCountFields
        ''' <summary>
        ''' The values equal the pad button ids for section selection, so Enter can pass
        ''' DrawerCountFields.Coin or Currency back into DrawerCountNumberPadButtonClicked.
        ''' </summary>
        Currency = 901
        Coin = 902
        Checks = 903
        GiftCertificates = 904
    End Enum


End Class
