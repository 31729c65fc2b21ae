' Handles tender in a foreign currency. The currencies from the data service get their button
' captions and are published as a list, and each one's balance due is converted at its rate.
' Choosing a currency sets the presets and prompts for the amount tendered in that currency. Once
' an amount is applied, the confirmation works out the change in both currencies. The selected
' currency id is the shared state, which the confirmation reads to find its rate.
Imports LormeTia
Imports PosExtensionsStandard.Extensions
Imports System.Collections.ObjectModel
Imports Microsoft.VisualBasic

Namespace ViewModels.Settle
    Partial Public Class SettleScreenViewModel

#Region "Methods"

        Private Sub LoadForeignCurrency()
            Try
                _ForeignCurrencyList = New ObservableCollection(Of ForeignCurrency)
                For Each curr In Dataservice.ForeignCurrencies
                    With curr
                        .Abbreviation = .Abbreviation
                        .Country = .Country
                        .CurrencyName = .CurrencyName
                        .Symbol = .Symbol
                        .ExchangeRate = .ExchangeRate
                        .ForeignCurrencyId = .ForeignCurrencyId
                        ' The rate caption reads as one unit of local currency, formatted, equal
                        ' to the foreign symbol followed by the rate, such as 1.25.
                        .ExchangeRateButtonText = FormatCurrency(1) & " = " & .Symbol & CStr(.ExchangeRate)
                        .CurrencyDescriptionButtonText = .Symbol & " " & .Abbreviation
                    End With
                    _ForeignCurrencyList.Add(curr)
                Next
                ' One notification is raised once the list is built, because the field is replaced
                ' directly rather than through the property.
                OnPropertyChanged("ForeignCurrencyList")
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "LoadForeignCurrency")
            End Try
        End Sub

        Private Sub ForeignCurrencyButtonClicked(ByVal foreignCurrencyId As Integer)
            Try
                Dim currencyName As String = String.Empty
                Dim symbol As String = String.Empty
                ' Stored before the search so that a later confirmation can find the same
                ' currency.
                _SelectedForeignCurrencyId = foreignCurrencyId
                'set values for selected foreignCurrency
                For Each curr In ForeignCurrencyList
                    If curr.ForeignCurrencyId = _SelectedForeignCurrencyId Then
                        currencyName = curr.CurrencyName
                        symbol = curr.Symbol
                        SetPresetsButtonText(symbol)
                        ' Shows the balance due caption as last set by
                        ' UpdateForeignCurrencyOrderTotal. That method must have run since the
                        ' balance last changed for the header to be current.
                        AmountTenderedHeaderText = $"{TT_BALANCEDUE}: {curr.BalanceDueButtonText} {curr.Abbreviation}"
                        Exit For
                    End If
                Next
                ' With no currency matching, name and symbol stay empty and the presets and header
                ' are left as they were, yet the prompt and the panel switch still happen.
                AmountTenderedEnterAmountText = $"{TT_ENTERTHEAMOUNTTENDEREDIN} {currencyName} {symbol}"
                ForeignCurrencyVisible = False
                AmountTenderedVisible = True
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "ForeignCurrencyButtonClicked")
            End Try
        End Sub

        ''' <summary>
        ''' Fills the foreign exchange confirmation for the selected currency and shows it: the
        ''' currency, its rate, and the change in both currencies. The amount tendered is in the
        ''' foreign currency and the amount applied is in local currency; a rate of zero or below
        ''' counts as 1, as the tender does. For example, 100 tendered at a rate of 1.25 with 60
        ''' applied gives 20.00 local and 25.00 foreign change.
        ''' </summary>
        Private Sub SetForeignExchangeConfirmation(ByVal amountAppliedLocal As Double)
            Try
                For Each curr In ForeignCurrencyList
                    If curr.ForeignCurrencyId = _SelectedForeignCurrencyId Then
                        Dim rate As Double = If(curr.ExchangeRate.GetValueOrDefault > 0, curr.ExchangeRate.GetValueOrDefault, 1)
                        ' Nothing holds the change at zero, so an applied amount above the
                        ' converted tender shows as negative change in both texts.
                        Dim changeLocal As Double = Double.Parse(_AmountTenderedText, Globalization.NumberStyles.Currency) / rate - amountAppliedLocal
                        ForeignExchangeCurrencyText = curr.CurrencyDescriptionButtonText
                        ForeignExchangeRateText = curr.ExchangeRateButtonText
                        ForeignExchangeChangeDueForeignText = curr.Symbol & FormatNumber(changeLocal * rate)
                        ForeignExchangeChangeDueLocalText = FormatCurrency(changeLocal)
                        ForeignExchangeCompleteVisible = True
                        Exit For
                    End If
                Next
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "SetForeignExchangeConfirmation")
            End Try
        End Sub

        Private Sub UpdateForeignCurrencyOrderTotal()
            Try
                For Each curr In ForeignCurrencyList
                    With curr
                        ' Balance due is multiplied by the rate, so at a rate of 1.25 a balance of
                        ' 40 shows as the symbol followed by 50.00.
                        .BalanceDueButtonText = .Symbol & FormatNumber(CurrentOrder.BalanceDue * .ExchangeRate)
                    End With
                Next
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "UpdateForeignCurrencyOrderTotal")
            End Try
        End Sub

#End Region

    End Class


End Namespace
