' Carries one ticket's values as plain settable properties, with no methods, so any checking or
' agreement between fields is left to the code that fills and reads an instance. A new instance
' starts with zeros, False, empty strings and, for the two order times, the current time; the
' import lets those two defaults call Now unqualified.
Imports Microsoft.VisualBasic.DateAndTime

Public Class cWebTicket
    Public Property Archived As Boolean = False
    Public Property Bank As Boolean = False
    Public Property BarTabId As Integer = 0
    Public Property BarTaxInc1 As Double = 0.0
    Public Property BarTaxInc2 As Double = 0.0
    Public Property BarTaxInc3 As Double = 0.0
    Public Property CheckIn As Boolean = False
    Public Property Combined As Boolean = False
    Public Property CustomerId As Integer = 0
    ''' <summary>
    ''' With no initializer this still starts as False, the language default for Boolean.
    ''' </summary>
    Public Property DelayOrder As Boolean
    Public Property DeliveryStatus As Integer = 0
    Public Property Discount As Double = 0.0
    Public Property DrawerId As Integer = 0
    Public Property DrawerReset As Boolean = False
    Public Property GratuityAmount As Double = 0.0
    Public Property Guests As Integer = 0
    Public Property MandatoryGratuity As Boolean = False
    Public Property NewTicketId As Integer = 0
    ''' <summary>
    ''' Strings start as empty rather than Nothing, so a fresh instance's text fields can be read
    ''' without a null check.
    ''' </summary>
    Public Property Notes As String = String.Empty
    Public Property OrderTypeId As Integer = 0
    Public Property RefundId As Integer = 0
    Public Property SeatingChartId As Integer = 0
    Public Property Settled As Boolean = False
    Public Property Split As Integer = 0
    Public Property SRMStatus As Integer = 0
    Public Property Subtotal As Double = 0.0
    Public Property Tax1 As Double = 0.0
    Public Property Tax2 As Double = 0.0
    Public Property Tax3 As Double = 0.0
    Public Property TaxExempt As Boolean = False
    Public Property TerminalId As Integer = 0
    ''' <summary>
    ''' With no initializer this starts as Date's default, midnight on 1 January 0001, unlike the
    ''' two order times below.
    ''' </summary>
    Public Property TimeDateStamp As Date
    Public Property UserId As Integer = 0
    ''' <summary>
    ''' The square brackets escape the name; callers still write .Void.
    ''' </summary>
    Public Property [Void] As Boolean = False
    Public Property VoidReasonId As Integer = 0
    Public Property VoidUserId As Integer = 0
    Public Property WebOrderId As String = String.Empty
    Public Property ytAddress1 As String = String.Empty
    Public Property ytAddress2 As String = String.Empty
    Public Property ytAddressDescription As String = String.Empty
    Public Property ytAddressName As String = String.Empty
    Public Property ytAddressName2 As String = String.Empty
    Public Property ytBankAuthCode As String = String.Empty
    Public Property ytCity As String = String.Empty
    Public Property ytCompanyName As String = String.Empty
    Public Property ytEmail As String = String.Empty
    Public Property ytOrderStatus As String = String.Empty
    Public Property ytPaymentMethod As String = String.Empty
    Public Property ytPhone1 As String = String.Empty
    Public Property ytPhone2 As String = String.Empty
    Public Property ytPostalCode As String = String.Empty
    Public Property ytPrimaryAddress As String = String.Empty
    Public Property ytRegionCode As String = String.Empty
    ''' <summary>
    ''' Without initializers these start at 0 and 0.0.
    ''' </summary>
    Public Property ytShipMethodId As Integer
    Public Property ytShippingCost As Double
    ''' <summary>
    ''' Now is evaluated separately for each new instance, in local time, and again for the submit
    ''' time, so the two defaults can differ by a few ticks.
    ''' </summary>
    Public Property ytStartOrderDateTime As Date = Now
    Public Property ytSubmitOrderDateTime As Date = Now
    Public Property ytWebUserId As String = String.Empty
End Class
