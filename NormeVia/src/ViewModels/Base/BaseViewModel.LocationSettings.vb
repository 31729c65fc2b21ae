' Loads location settings one key at a time into the view model's properties through three typed
' helpers. Each helper awaits a call on HttpClient, logs any exception and returns 0, False or an
' empty string. The table-plan reload follows the same log-and-continue pattern, so none of these
' methods pass an exception back to the caller.
Imports System.Linq.Enumerable
Imports Xamarin.Forms
Imports LormeTia.Legacy
Imports SettingsHelpers
Imports CommunityToolkit.Mvvm.ComponentModel
Imports NormeVia.Base

Namespace ViewModels.Base
Partial Public MustInherit Class BaseViewModel
    Inherits ObservableObject
#Region "Location Specific"

    ''' <summary>
    ''' Get Location Settings
    ''' </summary>
    Private Async Function GetLocationSettings() As Task
        ' Each setting is awaited in turn, so if an assignment throws, the settings after it keep
        ' their earlier values.
        Try
            'User Settings
            VatTax = Await GetBooleanSetting("VatTax")
            ' The key read here differs from the property name it sets.
            SmsEnabled = Await GetBooleanSetting("TwilioEnabled")
            MenuItemCountersEnabled = Await GetBooleanSetting("MenuItemCountersEnabled")
            ServerPermissionId = Await GetNumericSetting("ServerPermissionId")
            DriverPermissionId = Await GetNumericSetting("DriverPermissionId")
            NumberPadInputLimit = Await GetNumericSetting("NumberPadInputLimit")
            ButtonCornerRadius = Await GetNumericSetting("ButtonCornerRadius")
            SynchronousSubmitEnabled = Await GetBooleanSetting("SynchronousSubmitEnabled")
            'Keep Welsanex Pos this for now
            AutoSettleFractionalBalance = Await GetBooleanSetting("AutoSettleFractionalBalance")
            AutoSettleOrdersWithNoTransactions = Await GetBooleanSetting("AutoSettleOrdersWithNoTransactions")
            RewardsEnabled = Await GetBooleanSetting("RewardsEnabled")
            LoyaltyCardAmountBonus = Await GetNumericSetting("LoyaltyCardAmountBonus")
        Catch ex As Exception
            ex.WriteErrorLog()
        End Try

    End Function

    Public Async Function GetNumericSetting(ByVal settingKey As String) As Task(Of Double)
        Try
            ' A failed fetch also returns 0, so a caller cannot tell it apart from a stored zero.
            Return Await HttpClient.NumericSetting(settingKey, 0)
        Catch ex As Exception
            ex.WriteErrorLog()
            Return 0
        End Try
    End Function

    Public Async Function GetBooleanSetting(ByVal settingKey As String) As Task(Of Boolean)
        Try
            ' A failure gives False, the same value as a disabled setting.
            Return Await HttpClient.BooleanSetting(settingKey, False)
        Catch ex As Exception
            ex.WriteErrorLog()
            Return False
        End Try
    End Function

    Public Async Function GetStringSetting(ByVal settingKey As String) As Task(Of String)
        Try
            Return Await HttpClient.StringSetting(settingKey, "")
        Catch ex As Exception
            ex.WriteErrorLog()
            ' A failure returns an empty string, the same text passed as the second argument
            ' above.
            Return String.Empty
        End Try
    End Function


#End Region

#Region "Table Plans"

    Public Async Function ReloadSeatingCharts() As Task
        Try
            ' The result is not kept here, and an error is only logged.
            Await Dataservice.GetSeatingCharts()
        Catch ex As Exception
            ex.WriteErrorLog()
        End Try
    End Function


#End Region

End Class
End Namespace
