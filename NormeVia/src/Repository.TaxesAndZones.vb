' Loads transaction buttons, tax rates, delivery zones, customer types and removed-item reasons
' from HttpClient into repository list properties. Some loaders first fill display fields on each
' returned item. Each method awaits its HttpClient member and catches any exception, logs it and
' does not rethrow. When a call fails, its property keeps its previous value.
Imports System.ComponentModel

Imports LormeTia
Imports AmigoPosInterfaces.CloudApis
Imports AmigoPosInterfaces.Locals
Imports AmigoPosInterfaces.OpenApis
Imports PosExtensions
Imports Microsoft.VisualBasic

Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository
    Private Async Function GetTransactionButtons() As Task

        Try
            UiTransactionButtons = New List(Of uiTransactionButton)(Await HttpClient.TransactionButtons)
            ' Each button gets an empty background, a white foreground and an icon path looked up
            ' by its ButtonId.
            For Each uiTransactionButton In UiTransactionButtons
                uiTransactionButton.ButtonBackground = ""
                uiTransactionButton.ButtonForeground = "#FFFFFF"
                uiTransactionButton.ButtonIcon = PosExtensions.Utilities.XamlPathConstants.XamlPathTransactionButtonIcon(uiTransactionButton.ButtonId)
            Next
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try


    End Function

    Private Async Function GetTaxes() As Task

        Try
            Dim Results As IEnumerable(Of Tax) = Await HttpClient.TaxRatesList

            For Each items In Results
                ' Missing tax parts count as zero, so 10, Nothing and 5 give a TotalTax of 15 and
                ' a Description like "VAT (15)".
                items.TotalTax = items.Tax1Value.GetValueOrDefault() + items.Tax2Value.GetValueOrDefault() + items.Tax3Value.GetValueOrDefault()
                items.Description = items.TaxName.ToString() & " (" & items.TotalTax & ")"
            Next

            Taxes = New List(Of Tax)(Results)
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Public Async Function GetDeliveryZones() As Task Implements IRepository.GetDeliveryZones

        Try
            Dim Results As IEnumerable(Of DeliveryZone) = Await HttpClient.GetDeliveryZones

            For Each deliveryZone In Results
                ' A missing ZoneName shows "-" and a missing charge shows as zero currency. The
                ' free-limit suffix is added only when FreeLimit is above zero, because a null
                ' FreeLimit makes the test false.
                deliveryZone.ZoneNameDisplay = If(deliveryZone.ZoneName, "-") & " " & FormatCurrency(If(deliveryZone.ZoneCharge, 0)) & If(deliveryZone.FreeLimit > 0, " (" & FormatCurrency(If(deliveryZone.FreeLimit, 0)).ToString() & " " & TT_FREE & ")", "")

                ' A zero or null ZoneCharge shows TT_FREE instead of an amount.
                deliveryZone.ZoneDescription = " " & deliveryZone.ZoneName & " (" & (If(deliveryZone.ZoneCharge > 0, FormatCurrency(deliveryZone.ZoneCharge), TT_FREE) & ")")

            Next

            DeliveryZones = New List(Of DeliveryZone)(Results)
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Public Async Function GetCustomerTypes() As Task

        Try
            CustomerTypesList = New List(Of CustomerType)(Await HttpClient.CustomerTypesList)
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function GetRemovedItemReasons() As Task
        Try
            ' No display fields are set here, unlike taxes and zones.
            RemovedItemReasons = New List(Of RemovedItemReason)(Await HttpClient.GetRemovedItemReasons)
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

End Class
