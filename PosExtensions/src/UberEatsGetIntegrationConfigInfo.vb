''' <summary>
''' Has no members of its own; it only groups the nested types of the config response.
''' </summary>
Public Class UberEatsGetIntegrationConfigInfo

#Region "Constructors"

#End Region

#Region "Methods"

#End Region

#Region "Classes"

	''' <summary>
	''' Root object from Uber Eats Get Integration Config info
	''' </summary>
	Public Class Rootobject

#Region "Properties"
		''' <summary>
		''' These names keep the service's field spelling, so leave them as they stand.
		''' </summary>
		Public Property allowed_customer_requests As Allowed_Customer_Requests
		Public Property integrator_brand_id As String
		Public Property integrator_store_id As String
		Public Property is_order_manager As Boolean
		Public Property merchant_store_id As String
		Public Property require_manual_acceptance As Boolean
		''' <summary>
		''' Held as a plain string; nothing here parses what it contains.
		''' </summary>
		Public Property store_configuration_data As String
		Public Property webhooks_config As Webhooks_Config
		''' <summary>
		''' A Boolean left unset reads False, the same as disabled.
		''' </summary>
		Public Property integration_enabled As Boolean
#End Region

	End Class

	''' <summary>
	''' Allowed customer request object from Uber Eats Get Integration Config info
	''' </summary>
	Public Class Allowed_Customer_Requests

#Region "Properties"
		Public Property allow_single_use_items_requests As Boolean
		Public Property allow_special_instruction_requests As Boolean
#End Region

	End Class

	''' <summary>
	''' Webhooks config object from Uber Eats Get Integration Config info
	''' </summary>
	Public Class Webhooks_Config

#Region "Properties"
		''' <summary>
		''' Each webhook object stays Nothing until assigned; check it before reading is_enabled.
		''' </summary>
		Public Property order_release_webhooks As Order_Release_Webhooks
		Public Property schedule_order_webhooks As Schedule_Order_Webhooks
		Public Property delivery_status_webhooks As Delivery_Status_Webhooks
		Public Property webhooks_version As String
#End Region

	End Class

	''' <summary>
	''' Order release webhooks object from Uber Eats Get Integration Config info
	''' </summary>
	Public Class Order_Release_Webhooks

#Region "Properties"
		Public Property is_enabled As Boolean
#End Region

	End Class

	''' <summary>
	''' Schedule order webhooks object from Uber Eats Get Integration Config info
	''' </summary>
	Public Class Schedule_Order_Webhooks

#Region "Properties"
		Public Property is_enabled As Boolean
#End Region

	End Class

	''' <summary>
	''' Delivery status webhooks object from Uber Eats Get Integration Config info
	''' </summary>
	Public Class Delivery_Status_Webhooks

#Region "Properties"
		Public Property is_enabled As Boolean
#End Region

	End Class

#End Region

End Class
