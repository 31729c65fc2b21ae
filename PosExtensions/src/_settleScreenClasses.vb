Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers

''' <summary>
''' The settle screen's data work: the order to settle, the payment methods (transaction types)
''' and the number pad's amount field.
''' </summary>
Public Class _settleScreenClasses

    ''' <summary>
    ''' True when the settle screen prints the receipt as soon as the order is paid, that is when
    ''' the SettleScreen setting PayNowReceipt is "1".
    ''' </summary>
    Public Shared ReadOnly Property PayNowReceipt As Boolean
        Get
            Try
                Return RegistryHelpers.RegRead("SettleScreen", "PayNowReceipt") = "1"
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, "PayNowReceipt")
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The order with its totals worked out as GetOrderTotalByBarTabId does: subtotal plus taxes,
    ''' less the discount, plus gratuity, delivery charge and surcharge. With VAT the taxes are
    ''' already in the prices and are not added. Total is that sum too, and the balance due is it less
    ''' the payments not voided, to the cent. Nothing when the order cannot be read.
    ''' </summary>
    Public Shared Async Function LoadOrderToSettle(orderId As Integer, vatTax As Boolean) As Task(Of Ticket)
        Try
            Dim order As Ticket = Await OrderEntry.GetOrder(orderId)
            If order Is Nothing Then Return Nothing
            With order
                .TaxTotal = If(vatTax, 0, .Tax1.GetValueOrDefault + .Tax2.GetValueOrDefault + .Tax3.GetValueOrDefault)
                .OrderTotal = .Subtotal.GetValueOrDefault + .TaxTotal.GetValueOrDefault - .Discount.GetValueOrDefault +
                    .GratuityAmount.GetValueOrDefault + .DeliveryCharge.GetValueOrDefault + .SurchargeAmount.GetValueOrDefault
                .Total = .OrderTotal
                .PaymentsReceived = Await SettleScreen.OrderTransactionsTotal(orderId)
                .BalanceDue = Math.Round(.Total.Value - .PaymentsReceived.Value, 2, MidpointRounding.AwayFromZero)
            End With
            Return order
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "LoadOrderToSettle")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The payment methods by button position, or by description when sortAlphabetically.
    ''' customPaymentTypesOnly keeps those that ask for an amount or a text on the settle screen.
    ''' </summary>
    Public Shared Async Function TransactionTypesList(includeDisabled As Boolean, sortAlphabetically As Boolean, customPaymentTypesOnly As Boolean) As Task(Of IEnumerable(Of TransactionType))
        Try
            Using db As New AppDBContext
                Dim query As IQueryable(Of TransactionType) = db.TransactionTypes
                If Not includeDisabled Then query = query.Where(Function(x) x.Disable Is Nothing OrElse x.Disable = False)
                If customPaymentTypesOnly Then query = query.Where(Function(x) x.CurrencyFieldEnabled OrElse x.TextFieldEnabled)
                query = If(sortAlphabetically, query.OrderBy(Function(x) x.Description), query.OrderBy(Function(x) x.ButtonPosition))
                Return Await query.ToListAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "TransactionTypesList")
            Return New List(Of TransactionType)
        End Try
    End Function

    ''' <summary>
    ''' Adds a payment method after the last button and returns its TransactionTypeId, or 0.
    ''' </summary>
    Public Shared Async Function SavePaymentMethod(transactionType As TransactionType) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                If transactionType.ButtonPosition Is Nothing Then
                    transactionType.ButtonPosition = If(Await db.TransactionTypes.MaxAsync(Function(x) x.ButtonPosition), 0) + 1
                End If
                db.TransactionTypes.Add(transactionType)
                Await db.SaveChangesAsync()
                Return transactionType.TransactionTypeId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SavePaymentMethod")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Formats number pad input as an amount with two decimals, the digits read as cents:
    ''' "1234" gives "12.34", "5" gives "0.05". With withCurrencySymbol the amount is formatted as
    ''' currency in the current culture. keyAscii is the code of the key pressed; a key other than
    ''' a digit leaves the input as it was.
    ''' </summary>
    Public Shared Function CurrencyField(inputText As String, keyAscii As Integer, withCurrencySymbol As Boolean) As String
        Try
            If keyAscii < 48 OrElse keyAscii > 57 Then Return inputText
            Dim digits As String = New String(If(inputText, String.Empty).Where(Function(c) Char.IsDigit(c)).ToArray())
            Dim amount As Decimal = If(digits.Length = 0, 0D, Decimal.Parse(digits) / 100D)
            Return If(withCurrencySymbol, FormatCurrency(amount), amount.ToString("0.00"))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CurrencyField")
            Return inputText
        End Try
    End Function

End Class
