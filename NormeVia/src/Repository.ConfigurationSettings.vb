' Loads configuration and customer data into the Repository from stored settings and from
' HttpClient. Each private loader fills one Repository property and logs any exception, so a
' failed load leaves that property as it was. GetCustomer reads DeliveryMapSettings, so
' GetDeliveryMapSettings must have set it first; if it is still Nothing, reading its distance
' limit throws, and the error is logged.
Imports LormeTia
Imports System.ComponentModel
Imports SettingsHelpers

Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository

    Private Async Function GetMiniReportHeaderText() As Task
        Try
            ' The object is assigned only after all seven settings have been awaited one after
            ' another, so if any read throws, MiniReportHeaderText keeps its previous value.
            MiniReportHeaderText = New MiniReportHeaderText With
                {
                    .BusinessName = Await GetStringSetting("BusinessName"),
                    .BusinessAddress = Await GetStringSetting("BusinessAddress"),
                    .BusinessAddressLine2 = Await GetStringSetting("BusinessAddressLine2"),
                    .BusinessCity = Await GetStringSetting("BusinessCity"),
                    .BusinessRegion = Await GetStringSetting("BusinessRegion"),
                    .BusinessPostalCode = Await GetStringSetting("BusinessPostalCode"),
                    .BusinessTelephone = Await GetStringSetting("BusinessTelephone")
                }
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetDeliveryMapSettings() As Task
        Try
            ' If this call fails, DeliveryMapSettings keeps its earlier value, possibly Nothing,
            ' which GetCustomer then dereferences.
            DeliveryMapSettings = Await HttpClient.GetDeliveryMapSettings()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetRewardsServiceSettings() As Task
        Try
            RewardsServiceSettings = Await HttpClient.GetRewardsServiceSettings()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetTableStatusDefinitions() As Task
        Try
            ' The returned sequence is copied into a new List, so the property holds its own list.
            TableStatusDefinitions = New List(Of TableStatusDefinition)(Await HttpClient.GetTableStatusDefinitions(False))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    'This function gets a customer details and the customer sales history from the back end
    Async Function GetCustomer(customerDetailsId As Integer,
                               includeSalesData As Boolean) As Task(Of Customer) Implements IRepository.GetCustomer
        Try
            ' The VAT flag and the three translated labels are passed unchanged to
            ' HttpClient.GetCustomer, together with the delivery distance limit.
            Dim priceInclusiveOfVat = Await GetBooleanSetting("VatTax")
            Dim saleLocalText = Await GetLocalTranslation("Sale", 99)
            Dim paymentLocalText = Await GetLocalTranslation("Payment", 99)
            Dim orderLocalText = Await GetLocalTranslation("Order", 99)
            Dim customer = Await HttpClient.GetCustomer(customerDetailsId,
                                                        includeSalesData,
                                                        priceInclusiveOfVat,
                                                        saleLocalText,
                                                        paymentLocalText,
                                                        orderLocalText,
                                                        DeliveryMapSettings.DeliveryMapDistanceLimit)
            Return customer
        Catch ex As Exception
            ' Any failure here, including a Nothing DeliveryMapSettings, returns Nothing, so
            ' callers must check the result before using it.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
