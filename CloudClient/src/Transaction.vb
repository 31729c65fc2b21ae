' Plain entity for one transaction row, mapped by data annotations: an integer key plus nullable
' values for every other column, with no behavior.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

#Region "System"


Public Class Transaction

    ''' <summary>
    ''' Key marks TransactionId as the primary key; until it is set, it stays 0.
    ''' </summary>
    <Key>
    Public Property TransactionId As Integer
    Public Property TransactionTypeId As Integer?
    Public Property TicketId As Integer?
    Public Property UserId As Integer?
    Public Property TerminalId As Integer?
    Public Property CashDrawerId As Integer?
    Public Property Amount As Double?
    Public Property GratuityAmount As Double?
    Public Property AmountTendered As Double?
    Public Property Void As Boolean?
    ''' <summary>
    ''' Maps TimeDateStamp to datetime2, which has a wider range and finer precision than datetime.
    ''' </summary>
    <Column(TypeName:="datetime2")>
    Public Property TimeDateStamp As DateTime?
    Public Property BankCheckNumber As Integer?
    Public Property Archived As Boolean?
    Public Property DrawerReset As Boolean?
    Public Property ExtAuthCode As Integer?
    Public Property DrawerResetId As Integer?
    Public Property ExtendedInfo As String

End Class
#End Region
