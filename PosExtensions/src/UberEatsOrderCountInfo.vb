''' <summary>
''' Counts default to zero, so an unset count reads the same as no orders.
''' </summary>
Public Class UberEatsOrderCountInfo

#Region "Properties"

	''' <summary>
	''' Number of pending orders
	''' </summary>
	Public Property PendingOrders As Integer

	''' <summary>
	''' Number of active orders
	''' </summary>
	Public Property ActiveOrders As Integer

	''' <summary>
	''' Number of scheduled orders
	''' </summary>
	Public Property ScheduledOrders As Integer

#End Region

#Region "Constructors"

#End Region

#Region "Methods"

#End Region

End Class
