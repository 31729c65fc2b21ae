''' <summary>
''' Holds the data for one detail line of a web ticket: the item, its quantities, prices, tax,
''' inventory state and the web order it came from. Every property except HoldDateTime has an
''' initializer, so strings start empty and numbers start at zero instead of Nothing.
''' </summary>
Public Class cWebTicketDetail
    Public Property BoundItem As String = String.Empty
    Public Property CartXMLInfo As String = String.Empty
    Public Property Deposit As Double = 0.0
    Public Property Discount As Double = 0.0
    Public Property GuestId As Integer = 0
    ''' <summary>
    ''' With no initializer, this property holds the Date default, which is midnight on January 1 of
    ''' year 1, until it is set.
    ''' </summary>
    Public Property HoldDateTime As Date
    Public Property IniQty As Double = 0.0
    Public Property InventoryAdded As Boolean = False
    Public Property InventoryAdjust As Double = 0.0
    Public Property ItemDesc As String = String.Empty
    Public Property ItemId As Integer = 0
    Public Property ItemName As String = String.Empty
    Public Property ItemStatusId As Integer = 0
    Public Property ItemTypeId As Integer = 0
    Public Property MiscPrinterId As Integer = 0
    Public Property ModelID As Integer = 0
    Public Property OptCode As String = String.Empty
    Public Property OptCodeAmigoPos As String = String.Empty
    Public Property PrepPrinters As String = String.Empty
    Public Property PrepText As String = String.Empty
    Public Property PrepText2 As String = String.Empty
    Public Property Price As Double = 0.0
    Public Property ProductURL As String = String.Empty
    Public Property PurchaseCost As Double = 0.0
    Public Property QtyDetail As String = String.Empty
    Public Property Quantity As Double = 0.0
    Public Property RefundId As Integer = 0
    Public Property Removed As Boolean = False
    Public Property RemovedItemReasonId As Integer = 0
    Public Property TakeOut As Boolean = False
    Public Property Tax As Double = 0.0
    Public Property TaxRateId As Integer = 0
    Public Property TaxTotal As Double = 0.0
    Public Property TicketId As Integer = 0
    ''' <summary>
    ''' Now is evaluated when each instance is created, so the stamp records when the object was
    ''' built, not when it was saved.
    ''' </summary>
    Public Property TimeDateStamp As Date = Now
    Public Property UnitCost As Double = 0.0
    Public Property WebItemTypeId As Integer = 0
    Public Property WebOrderDetailID As Integer = 0
    Public Property WeborderId As Integer = 0
    ''' <summary>
    ''' This is an Integer, while Quantity is a Double, so fractional amounts are lost here.
    ''' </summary>
    Public Property WebQuantity As Integer = 0
    Public Property WebTax As Double = 0.0
End Class
