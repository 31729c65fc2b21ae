' Holds the Uber Eats interface settings as plain properties, each tagged with Display metadata
' that a settings editor shows as label and help text. Boolean and Integer settings start as False
' and 0, and strings start as Nothing, except the API base URL, which is chosen per instance at
' construction.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Namespace UberEats.Models
''' <summary>
''' Each Display attribute supplies the label and help text shown for its setting.
''' </summary>
Public Class UberEatsSettingsInfo

    <Display(Name:="Enabled", Description:="Check the box to enable the Uber Eats interface.")>
    Public Property UberEatsEnabled As Boolean

    <Display(Name:="Client Id", Description:="Enter the Uber Eats client id.")>
    Public Property UberEatsClientId As String

    <Display(Name:="Client Secret", Description:="Enter the Uber Eats client secret.")>
    Public Property UberEatsClientSecret As String

    <Display(Name:="Store Id", Description:="Enter the Uber Eats store id.")>
    Public Property UberEatsStoreId As String

    ''' <summary>
    ''' ReadOnly only marks the property for editors, and code can still assign it. The initializer
    ''' runs once per instance, so an instance created with a debugger attached keeps the debug
    ''' host.
    ''' </summary>
    <Display(Name:="Url", Description:="Enter the ZenraRex Uber Eats Api Url.")>
    <[ReadOnly](True)>
    Public Property UberEatsZenraRexBaseUrl As String = If(System.Diagnostics.Debugger.IsAttached, "https://ubereatsapi.debug.example/", "https://ubereatsapi.example/")

    ''' <summary>
    ''' These integer ids default to 0 until set, and nothing here checks that they match an
    ''' existing record.
    ''' </summary>
    <Display(Name:="Pos User", Description:="Select the pos user to assign to new Uber Eats orders.")>
    Public Property UberEatsPosUserId As Integer

    <Display(Name:="Pos Payment Method", Description:="Select the pos payment method to assign to new Uber Eats orders.")>
    Public Property UberEatsPaymentMethodId As Integer

    ''' <summary>
    ''' The four order type ids are independent, so two fulfilment modes may share one order type.
    ''' </summary>
    <Display(Name:="Delivery By Uber Order Type", Description:="Select the order type to assign Uber Eats Delivery By Uber orders.")>
    Public Property UberEatsOrderTypeDeliveryByUber As Integer

    <Display(Name:="Delivery By Merchant Order Type", Description:="Select the order type to assign Uber Eats Delivery By Merchant orders.")>
    Public Property UberEatsOrderTypeDeliveryByMerchant As Integer

    <Display(Name:="Dine In Order Type", Description:="Select the order type to assign Uber Eats Dine In orders.")>
    Public Property UberEatsOrderTypeDineIn As Integer

    <Display(Name:="Pickup Order Type", Description:="Select the order type to assign Uber Eats Pickup orders.")>
    Public Property UberEatsOrderTypePickup As Integer

End Class
End Namespace
