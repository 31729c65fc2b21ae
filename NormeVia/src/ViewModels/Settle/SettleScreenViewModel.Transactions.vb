' Holds the bindable state of the settle screen and the code that leaves it. Nearly every property
' follows one pattern: compare with the backing field, store the value, and raise a change
' notification only when the value differs. CustomPaymentCurrencyField is the one setter with side
' effects, because it recomputes CustomPaymentTotalField from CurrentOrder's balance due, so
' CurrentOrder must be assigned before it. Finished closes the screen and returns either to order
' entry or to the orders list, using StayOnOrderEntryScreen to look up the current order's order
' type. Both methods log exceptions to ErrorLog rather than rethrowing them.
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports CommunityToolkit.Mvvm.Messaging
Imports DalneTra

Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
	Inherits NormeVia.ViewModels.Base.BaseViewModel

#Region " Properties "

	''' <summary>
	''' Like the setters that follow, this one returns early when the value is unchanged, so a
	''' repeated assignment raises no notification and the bound view does no extra work.
	''' </summary>
	Public Property CreditManualPreset3Selected() As Boolean
		Get
			Return _CreditManualPreset3Selected
		End Get
		Set(value As Boolean)
			If _CreditManualPreset3Selected = value Then Return
			_CreditManualPreset3Selected = value
			OnPropertyChanged(PropertyChangedArgs.CreditManualPreset3Selected)
		End Set
	End Property
	Public Property CreditManualPreset4Selected() As Boolean
		Get
			Return _CreditManualPreset4Selected
		End Get
		Set(value As Boolean)
			If _CreditManualPreset4Selected = value Then Return
			_CreditManualPreset4Selected = value
			OnPropertyChanged(PropertyChangedArgs.CreditManualPreset4Selected)
		End Set
	End Property
	''' <summary>
	''' The background properties hold plain strings and are only stored and announced here, so
	''' whatever the view expects in them is not checked at this point.
	''' </summary>
	Public Property PaymentDetailsBackground() As String
		Get
			Return _PaymentDetailsBackground
		End Get
		Set(value As String)
			' The shared String.Equals tells Nothing and an empty string apart, so changing
			' Nothing to "" still raises a notification.
			If String.Equals(_PaymentDetailsBackground, value) Then Return
			_PaymentDetailsBackground = value
			OnPropertyChanged(PropertyChangedArgs.PaymentDetailsBackground)
		End Set
	End Property
	Public Property PaymentDetailsHeaderText() As String
		Get
			Return _PaymentDetailsHeaderText
		End Get
		Set(value As String)
			If String.Equals(_PaymentDetailsHeaderText, value) Then Return
			_PaymentDetailsHeaderText = value
			OnPropertyChanged(PropertyChangedArgs.PaymentDetailsHeaderText)
		End Set
	End Property
	Public Property PaymentDetailsRow1HeaderText() As String
		Get
			Return _PaymentDetailsRow1HeaderText
		End Get
		Set(value As String)
			If String.Equals(_PaymentDetailsRow1HeaderText, value) Then Return
			_PaymentDetailsRow1HeaderText = value
			OnPropertyChanged(PropertyChangedArgs.PaymentDetailsRow1HeaderText)
		End Set
	End Property
	Public Property PaymentDetailsRow1DetailsText() As String
		Get
			Return _PaymentDetailsRow1DetailsText
		End Get
		Set(value As String)
			If String.Equals(_PaymentDetailsRow1DetailsText, value) Then Return
			_PaymentDetailsRow1DetailsText = value
			OnPropertyChanged(PropertyChangedArgs.PaymentDetailsRow1DetailsText)
		End Set
	End Property
	Public Property PaymentDetailsRow2HeaderText() As String
		Get
			Return _PaymentDetailsRow2HeaderText
		End Get
		Set(value As String)
			If String.Equals(_PaymentDetailsRow2HeaderText, value) Then Return
			_PaymentDetailsRow2HeaderText = value
			OnPropertyChanged(PropertyChangedArgs.PaymentDetailsRow2HeaderText)
		End Set
	End Property
	Public Property PaymentDetailsRow2DetailsText() As String
		Get
			Return _PaymentDetailsRow2DetailsText
		End Get
		Set(value As String)
			If String.Equals(_PaymentDetailsRow2DetailsText, value) Then Return
			_PaymentDetailsRow2DetailsText = value
			OnPropertyChanged(PropertyChangedArgs.PaymentDetailsRow2DetailsText)
		End Set
	End Property
	Public Property PaymentDetailsRow3HeaderText() As String
		Get
			Return _PaymentDetailsRow3HeaderText
		End Get
		Set(value As String)
			If String.Equals(_PaymentDetailsRow3HeaderText, value) Then Return
			_PaymentDetailsRow3HeaderText = value
			OnPropertyChanged(PropertyChangedArgs.PaymentDetailsRow3HeaderText)
		End Set
	End Property
	Public Property PaymentDetailsRow3DetailsText() As String
		Get
			Return _PaymentDetailsRow3DetailsText
		End Get
		Set(value As String)
			If String.Equals(_PaymentDetailsRow3DetailsText, value) Then Return
			_PaymentDetailsRow3DetailsText = value
			OnPropertyChanged(PropertyChangedArgs.PaymentDetailsRow3DetailsText)
		End Set
	End Property
	Public Property PaymentDetailsRow4HeaderText() As String
		Get
			Return _PaymentDetailsRow4HeaderText
		End Get
		Set(value As String)
			If String.Equals(_PaymentDetailsRow4HeaderText, value) Then Return
			_PaymentDetailsRow4HeaderText = value
			OnPropertyChanged(PropertyChangedArgs.PaymentDetailsRow4HeaderText)
		End Set
	End Property
	Public Property PaymentDetailsRow4DetailsText() As String
		Get
			Return _PaymentDetailsRow4DetailsText
		End Get
		Set(value As String)
			If String.Equals(_PaymentDetailsRow4DetailsText, value) Then Return
			_PaymentDetailsRow4DetailsText = value
			OnPropertyChanged(PropertyChangedArgs.PaymentDetailsRow4DetailsText)
		End Set
	End Property
	Public Property PaymentDetailsRow5HeaderText() As String
		Get
			Return _PaymentDetailsRow5HeaderText
		End Get
		Set(value As String)
			If String.Equals(_PaymentDetailsRow5HeaderText, value) Then Return
			_PaymentDetailsRow5HeaderText = value
			OnPropertyChanged(PropertyChangedArgs.PaymentDetailsRow5HeaderText)
		End Set
	End Property
	Public Property PaymentDetailsRow5DetailsText() As String
		Get
			Return _PaymentDetailsRow5DetailsText
		End Get
		Set(value As String)
			If String.Equals(_PaymentDetailsRow5DetailsText, value) Then Return
			_PaymentDetailsRow5DetailsText = value
			OnPropertyChanged(PropertyChangedArgs.PaymentDetailsRow5DetailsText)
		End Set
	End Property
	Public Property IDEnteredText() As String
		Get
			Return _IDEnteredText
		End Get
		Set(value As String)
			If String.Equals(_IDEnteredText, value) Then Return
			_IDEnteredText = value
			OnPropertyChanged(PropertyChangedArgs.IDEnteredText)
		End Set
	End Property
	''' <summary>
	''' Each preset has a Double value and a separate display text. Setting one does not update the
	''' other, so callers must keep each pair consistent themselves.
	''' </summary>
	Public Property Preset1Value() As Double
		Get
			Return _Preset1Value
		End Get
		Set(value As Double)
			' The Double comparison uses IEEE equality, so NaN never equals itself. Assigning NaN
			' again therefore raises a notification every time.
			If _Preset1Value = value Then Return
			_Preset1Value = value
			OnPropertyChanged(PropertyChangedArgs.Preset1Value)
		End Set
	End Property
	Public Property [Preset1Text]() As String
		Get
			Return _Preset1Text
		End Get
		Set(value As String)
			If String.Equals(_Preset1Text, value) Then Return
			_Preset1Text = value
			OnPropertyChanged(PropertyChangedArgs.Preset1Text)
		End Set
	End Property
	Public Property Preset2Value() As Double
		Get
			Return _Preset2Value
		End Get
		Set(value As Double)
			If _Preset2Value = value Then Return
			_Preset2Value = value
			OnPropertyChanged(PropertyChangedArgs.Preset2Value)
		End Set
	End Property
	Public Property [Preset2Text]() As String
		Get
			Return _Preset2Text
		End Get
		Set(value As String)
			If String.Equals(_Preset2Text, value) Then Return
			_Preset2Text = value
			OnPropertyChanged(PropertyChangedArgs.Preset2Text)
		End Set
	End Property
	Public Property Preset3Value() As Double
		Get
			Return _Preset3Value
		End Get
		Set(value As Double)
			If _Preset3Value = value Then Return
			_Preset3Value = value
			OnPropertyChanged(PropertyChangedArgs.Preset3Value)
		End Set
	End Property
	Public Property [Preset3Text]() As String
		Get
			Return _Preset3Text
		End Get
		Set(value As String)
			If String.Equals(_Preset3Text, value) Then Return
			_Preset3Text = value
			OnPropertyChanged(PropertyChangedArgs.Preset3Text)
		End Set
	End Property
	Public Property Preset4Value() As Double
		Get
			Return _Preset4Value
		End Get
		Set(value As Double)
			If _Preset4Value = value Then Return
			_Preset4Value = value
			OnPropertyChanged(PropertyChangedArgs.Preset4Value)
		End Set
	End Property
	Public Property [Preset4Text]() As String
		Get
			Return _Preset4Text
		End Get
		Set(value As String)
			If String.Equals(_Preset4Text, value) Then Return
			_Preset4Text = value
			OnPropertyChanged(PropertyChangedArgs.Preset4Text)
		End Set
	End Property
	Public Property Preset5Value() As Double
		Get
			Return _Preset5Value
		End Get
		Set(value As Double)
			If _Preset5Value = value Then Return
			_Preset5Value = value
			OnPropertyChanged(PropertyChangedArgs.Preset5Value)
		End Set
	End Property
	Public Property [Preset5Text]() As String
		Get
			Return _Preset5Text
		End Get
		Set(value As String)
			If String.Equals(_Preset5Text, value) Then Return
			_Preset5Text = value
			OnPropertyChanged(PropertyChangedArgs.Preset5Text)
		End Set
	End Property
	Public Property Preset6Value() As Double
		Get
			Return _Preset6Value
		End Get
		Set(value As Double)
			If _Preset6Value = value Then Return
			_Preset6Value = value
			OnPropertyChanged(PropertyChangedArgs.Preset6Value)
		End Set
	End Property
	Public Property [Preset6Text]() As String
		Get
			Return _Preset6Text
		End Get
		Set(value As String)
			If String.Equals(_Preset6Text, value) Then Return
			_Preset6Text = value
			OnPropertyChanged(PropertyChangedArgs.Preset6Text)
		End Set
	End Property
	''' <summary>
	''' This is display text only. No amount in this file is derived from it.
	''' </summary>
	Public Property NextCurrencyAmountText() As String
		Get
			Return _NextCurrencyAmountText
		End Get
		Set(value As String)
			If String.Equals(_NextCurrencyAmountText, value) Then Return
			_NextCurrencyAmountText = value
			OnPropertyChanged(PropertyChangedArgs.NextCurrencyAmountText)
		End Set
	End Property
	''' <summary>
	''' The transaction type decides whether CustomPaymentCurrencyField adds its amount to the
	''' displayed total, through AddCurrencyFieldToTotal.
	''' </summary>
	Public Property SelectedTransactionType() As TransactionType
		Get
			Return _SelectedTransactionType
		End Get
		Set(value As TransactionType)
			' The shared Equals returns True when both values are Nothing and False when only one
			' is. Otherwise it defers to the type's own Equals.
			If Equals(_SelectedTransactionType, value) Then Return
			_SelectedTransactionType = value
			OnPropertyChanged(PropertyChangedArgs.SelectedTransactionType)
		End Set
	End Property
	Public Property AmountTenderedEnterAmountText() As String
		Get
			Return _AmountTenderedEnterAmountText
		End Get
		Set(value As String)
			If String.Equals(_AmountTenderedEnterAmountText, value) Then Return
			_AmountTenderedEnterAmountText = value
			OnPropertyChanged(PropertyChangedArgs.AmountTenderedEnterAmountText)
		End Set
	End Property
	Public Property AmountTenderedAmountValueText() As String
		Get
			Return _AmountTenderedAmountValueText
		End Get
		Set(value As String)
			If String.Equals(_AmountTenderedAmountValueText, value) Then Return
			_AmountTenderedAmountValueText = value
			OnPropertyChanged(PropertyChangedArgs.AmountTenderedAmountValueText)
		End Set
	End Property
	Public Property AmountTenderedHeaderText() As String
		Get
			Return _AmountTenderedHeaderText
		End Get
		Set(value As String)
			If String.Equals(_AmountTenderedHeaderText, value) Then Return
			_AmountTenderedHeaderText = value
			OnPropertyChanged(PropertyChangedArgs.AmountTenderedHeaderText)
		End Set
	End Property
	Public Property SelectedPaymentMethodIcon() As String
		Get
			Return _SelectedPaymentMethodIcon
		End Get
		Set(value As String)
			If String.Equals(_SelectedPaymentMethodIcon, value) Then Return
			_SelectedPaymentMethodIcon = value
			OnPropertyChanged(PropertyChangedArgs.SelectedPaymentMethodIcon)
		End Set
	End Property
	Public Property SelectedPaymentMethodHeaderText() As String
		Get
			Return _SelectedPaymentMethodHeaderText
		End Get
		Set(value As String)
			If String.Equals(_SelectedPaymentMethodHeaderText, value) Then Return
			_SelectedPaymentMethodHeaderText = value
			OnPropertyChanged(PropertyChangedArgs.SelectedPaymentMethodHeaderText)
		End Set
	End Property
	Public Property SelectedPaymentMethodEnterIDText() As String
		Get
			Return _SelectedPaymentMethodEnterIDText
		End Get
		Set(value As String)
			If String.Equals(_SelectedPaymentMethodEnterIDText, value) Then Return
			_SelectedPaymentMethodEnterIDText = value
			OnPropertyChanged(PropertyChangedArgs.SelectedPaymentMethodEnterIDText)
		End Set
	End Property
	''' <summary>
	''' The entered amount is stored as a Double. No text property here is kept in step with it.
	''' </summary>
	Public Property AmountEnteredValue() As Double
		Get
			Return _AmountEnteredValue
		End Get
		Set(value As Double)
			If _AmountEnteredValue = value Then Return
			_AmountEnteredValue = value
			OnPropertyChanged(PropertyChangedArgs.AmountEnteredValue)
		End Set
	End Property
	Public Property CurrentOrder As Ticket
		Get
			Return _CurrentOrder
		End Get
		Set(value As Ticket)
			' A different Ticket instance raises the notification unless the Ticket type's Equals
			' treats the two as equal. The custom-payment total reads BalanceDue from this
			' property.
			If Equals(_CurrentOrder, value) Then Return
			_CurrentOrder = value
			OnPropertyChanged(PropertyChangedArgs.CurrentOrder)
		End Set
	End Property
	''' <summary>
	''' The cash discount amount and BalanceDueCashDiscount are independent properties, a number and
	''' a string. Nothing in this file recalculates one from the other.
	''' </summary>
	Public Property CashDiscountAmount() As Double
		Get
			Return _CashDiscountAmount
		End Get
		Set(value As Double)
			If _CashDiscountAmount = value Then Return
			_CashDiscountAmount = value
			OnPropertyChanged(PropertyChangedArgs.CashDiscountAmount)
		End Set
	End Property
	Public Property BalanceDueCashDiscount() As String
		Get
			Return _BalanceDueCashDiscount
		End Get
		Set(value As String)
			If String.Equals(_BalanceDueCashDiscount, value) Then Return
			_BalanceDueCashDiscount = value
			OnPropertyChanged(PropertyChangedArgs.BalanceDueCashDiscount)
		End Set
	End Property
	''' <summary>
	''' The surcharge amount is only stored and announced here. No total in this file reads it.
	''' </summary>
	Public Property CreditSurchargeAmount() As Double
		Get
			Return _CreditSurchargeAmount
		End Get
		Set(value As Double)
			If _CreditSurchargeAmount = value Then Return
			_CreditSurchargeAmount = value
			OnPropertyChanged(PropertyChangedArgs.CreditSurchargeAmount)
		End Set
	End Property
	Public Property [ChangeDueCashDiscountText]() As String
		Get
			Return _ChangeDueCashDiscountText
		End Get
		Set(value As String)
			If String.Equals(_ChangeDueCashDiscountText, value) Then Return
			_ChangeDueCashDiscountText = value
			OnPropertyChanged(PropertyChangedArgs.ChangeDueCashDiscountText)
		End Set
	End Property

	''' <summary>
	''' This free-text field takes no part in the total calculation below, unlike the currency
	''' field.
	''' </summary>
	Public Property CustomPaymentTextField() As String
		Get
			Return _CustomPaymentTextField
		End Get
		Set(value As String)
			If String.Equals(_CustomPaymentTextField, value) Then Return
			_CustomPaymentTextField = value
			OnPropertyChanged(PropertyChangedArgs.CustomPaymentTextField)
		End Set
	End Property
	''' <summary>
	''' Besides direct assignment, this total is rewritten each time CustomPaymentCurrencyField
	''' changes. A value set here directly lasts only until the next change to the currency field.
	''' </summary>
	Public Property CustomPaymentTotalField() As String
		Get
			Return _CustomPaymentTotalField
		End Get
		Set(value As String)
			If String.Equals(_CustomPaymentTotalField, value) Then Return
			_CustomPaymentTotalField = value
			OnPropertyChanged(PropertyChangedArgs.CustomPaymentTotalField)
		End Set
	End Property

	''' <summary>
	''' Entering an amount here refreshes the displayed total immediately, which keeps the total in
	''' step with what the user types.
	''' </summary>
	Public Property CustomPaymentCurrencyField() As String
		Get
			Return _customPaymentCurrencyField
		End Get
		Set(value As String)
			If String.Equals(_customPaymentCurrencyField, value) Then Return
			_customPaymentCurrencyField = value
			' The currency field's own notification fires before the total is recomputed. A
			' listener reacting to it may still read the previous CustomPaymentTotalField.
			MyBase.OnPropertyChanged(NameOf(CustomPaymentCurrencyField))
			' IsNumeric guards CDbl, so empty or non-numeric text never reaches the conversion.
			' AndAlso reads SelectedTransactionType only when the text is numeric. For example,
			' "5" with AddCurrencyFieldToTotal true and BalanceDue 20 formats 25 as currency in
			' the current culture, such as $25.00.
			If IsNumeric(_customPaymentCurrencyField) AndAlso SelectedTransactionType.AddCurrencyFieldToTotal Then
				' Add the custom payment currency amount to Balance Due
				CustomPaymentTotalField = Microsoft.VisualBasic.Strings.FormatCurrency(CDbl(_customPaymentCurrencyField) + CurrentOrder.BalanceDue)
			Else
				' Non-numeric text, or a transaction type that does not add the field, shows the
				' balance due alone. This branch also dereferences CurrentOrder, so a null order
				' throws here.
				CustomPaymentTotalField = Microsoft.VisualBasic.Strings.FormatCurrency(CurrentOrder.BalanceDue)
			End If
		End Set
	End Property
	Public Property CustomPaymentCurrencyFieldBackground() As String
		Get
			Return _CustomPaymentCurrencyFieldBackground
		End Get
		Set(value As String)
			If String.Equals(_CustomPaymentCurrencyFieldBackground, value) Then Return
			_CustomPaymentCurrencyFieldBackground = value
			OnPropertyChanged(PropertyChangedArgs.CustomPaymentCurrencyFieldBackground)
		End Set
	End Property
	Public Property CustomPaymentTextFieldBackground() As String
		Get
			Return _CustomPaymentTextFieldBackground
		End Get
		Set(value As String)
			If String.Equals(_CustomPaymentTextFieldBackground, value) Then Return
			_CustomPaymentTextFieldBackground = value
			OnPropertyChanged(PropertyChangedArgs.CustomPaymentTextFieldBackground)
		End Set
	End Property
	Public Property CustomPaymentTotalFieldBackground() As String
		Get
			Return _CustomPaymentTotalFieldBackground
		End Get
		Set(value As String)
			If String.Equals(_CustomPaymentTotalFieldBackground, value) Then Return
			_CustomPaymentTotalFieldBackground = value
			OnPropertyChanged(PropertyChangedArgs.CustomPaymentTotalFieldBackground)
		End Set
	End Property
#End Region

#Region " Methods "

	''' <summary>
	''' Matches the current order's OrderTypeId against Dataservice.OrderTypes and projects the
	''' nullable StayOnOrderEntryScreen flag. DefaultIfEmpty(False) makes an unmatched id yield
	''' False. FirstOrDefault picks the first of several matches, and GetValueOrDefault turns a null
	''' flag into False.
	''' </summary>
	Private Function StayOnOrderEntryScreen() As Boolean
		Try
			Return ( _
			 From x In Dataservice.OrderTypes
			 Where x.OrderTypeId = CurrentOrder.OrderTypeId).Select(Function(x) x.StayOnOrderEntryScreen).DefaultIfEmpty(False).FirstOrDefault.GetValueOrDefault
		Catch ex As Exception
			' Any failure, such as a null CurrentOrder or a data-access error, is logged and
			' treated as False. Finished then takes the orders-list path.
			ErrorLog.WriteErrorLog(ex)
			Return False
		End Try
	End Function
	''' <summary>
	''' Closes the settle screen after a transaction and chooses the next screen. SettleVisible and
	''' the pole display are updated after either branch.
	''' </summary>
	Private Sub Finished()
		Try

			' Both conditions are needed to return to order entry: the order type must ask to
			' stay, and the order-entry view model must report a submitted order id above zero. If
			' either fails, for example when the id is 0, control returns to the orders list.
			If StayOnOrderEntryScreen() AndAlso OrderEntryRef.LastOrderIdSubmitted > 0 Then
				' This reads the order type from OrderEntryRef.CurrentOrderInfo, not from
				' CurrentOrder, so the name prompt follows the order-entry view model's state. A
				' null QSCustomerNamePrompt counts as False.
				If OrderEntryRef.CurrentOrderInfo.OrderType.QSCustomerNamePrompt.GetValueOrDefault = True Then
					' The keyboard is requested before OrderEntryVisible is set, so the prompt is
					' opened while order entry is being made visible.
					MainWindowRef.ShowKeyboard(eOnScreenKeyboardType.Ticket, "ENTER THE CUSTOMER NAME", 20, "", "", 0, False)
				End If
				MainWindowRef.OrderEntryVisible = True
				' WeakReferenceMessenger delivers the message to every recipient registered for
				' MessengerLCDDisplay without holding them strongly. Recipients that were
				' collected receive nothing.
				WeakReferenceMessenger.Default.Send(New MessengerLCDDisplay With {.MessageType = eMessengerLCDDisplay.OrderEntry})
			Else
				' On the orders-list path, the action buttons are refreshed by message, and
				' GetOrdersCommand is executed with 0 before order entry is hidden, so the list
				' reloads as it becomes the active view.
				WeakReferenceMessenger.Default.Send(New RefreshUserActionButtonsMessage)
				OrdersListRef.GetOrdersCommand.Execute(0)
				MainWindowRef.OrderEntryVisible = False
			End If

			' The settle screen is hidden on both paths. If an earlier step throws, control jumps
			' to the Catch and this line does not run.
			MainWindowRef.SettleVisible = False
			' Sends two empty strings to the pole display on both paths after the navigation
			' change.
			PoleDisplayOutput("", "", True)
		Catch ex As Exception
			' Errors are logged and swallowed, so a caller of Finished gets no signal that
			' navigation stopped partway.
			ErrorLog.WriteErrorLog(ex)
		End Try
	End Sub
#End Region

End Class
End Namespace
