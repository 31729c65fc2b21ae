' Adds a cash discount helper, a dispatcher that turns button ids into page-navigation messages, a
' gift card status printout and a cash drawer permission check to the shared view-model base. Each
' navigation case sends a XamarinPushMessage on the default weak-reference messenger, and the
' listening view performs the push. Every method logs exceptions to ErrorLog and swallows them.
Imports LormeTia
Imports LormeTia.StandardMessages
Imports LormeTia.StandardSetupEntities
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers

Namespace ViewModels.Base


Partial Public MustInherit Class BaseViewModel
        Inherits ObservableObject

#Region "Methods"

    Public Async Function CalculateCashDiscount(amount As Double) As Task(Of Double)
        Try
            ' The setting is a percentage: with 3 and an amount of 49.99 the product is 1.4997,
            ' rounded to 1.50. Math.Round uses banker's rounding at exact midpoints.
            Return Math.Round(Await GetNumericSetting("CashPaymentDiscount") * 0.01 * amount, 2)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any failure, such as the setting lookup throwing, gives no discount instead of an
            ' error.
            Return 0
        End Try
    End Function

#End Region

#Region "Xamarin Buttons"
    Private Async Function XamarinButtonClicked(ByVal id As String) As Task
        Try
            ' Matching ignores case. An unknown id does nothing, and a null id throws inside the
            ' Try and is only logged.
            Select Case id.ToLower
                Case "neworder"
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.OrdersPage})
                Case "vieworders"
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.ViewOrdersPage})
                Case "settings"
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.SettingsPage})
                Case "wifi"
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.WifiTerminalPage})
                Case "inventory"
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.InventoryPage})
                Case "timeclock"
                    ' The user is set on the time clock view model before the push, so the page
                    ' opens with that user loaded.
                    Await Ioc.Default.GetRequiredService(Of TimeClockViewModel).SetUser()
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.TimeClockPage})
                Case "creditcards"
                    ' The credit card manager is loaded and its handler awaited before navigation.
                    ServiceReferences.CreditCardsRef.LoadManager(0)
                    Await ServiceReferences.CreditCardsRef.MainButtonClicked(500)
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.CreditCardsPage})
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region


#Region "Xamarin Printing"

    ''' <summary>
    ''' Prints the status slip of the cloud service's card last read (_cloudServiceCardInfo).
    ''' </summary>
    Public Async Function PrintGiftCardCloudStatus() As Task
        Try
            ' The never-expire setting is read first and passed to the report builder with the
            ' stored card info.
            PosExtensions.MiniReportFormat.PrintMiniReport(Await CardStatusCloudReport(_cloudServiceCardInfo, Await GetBooleanSetting("GiftCardsNeverExpire")), "gift card cloud status")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

#Region "Cash Drawer"

    Public Async Function OpenCashDrawer() As Task
        Try
            Try
                ' Only a user who lacks drawer permission but may override gets the prompt.
                If CurrentUser.CurrentPermission.AllowCashDrawerOpen = False Then
                    If CurrentUser.CurrentPermission.AllowOverride Then
                        ShowPermissionOverride("AllowCashDrawerOpen")
                        Dim u = Dataservice.PermissionOverrideValue
                    End If
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region


End Class
End Namespace
