' Fills the repository's shared settings and lookup data: phone format settings built from stored
' settings, no-sale and refund reasons and seating charts fetched through HttpClient, and a
' revenue center list mapped to description/value pairs. Each method catches and logs its own
' exceptions, so a failed load leaves the related property as it was, or returns Nothing.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports Microsoft.AppCenter.Analytics
Imports Newtonsoft.Json

Imports Welsanex.PosExtensions.Cleaner
Imports Welsanex.PosExtensions.Text
Imports LormeTia
Imports LormeTia.ClosingOperations
Imports LormeTia.MobileEntities
Imports LormeTia.Printer
Imports LormeTia.TranHistory
Imports NormeVia.Abstract
Imports CloudClient
Imports Microsoft.Win32
Imports SettingsHelpers
Imports Xamarin.Essentials
Imports Welsanex.PosExtensions.DateTime

Partial Public Class Repository : Implements INotifyPropertyChanged, IRepository

#Region "Phone Format/No Sale"

    Private Async Function GetPhoneFormatSettings() As Task
        Try
            ' All five settings are awaited before the object is assigned, so if any read throws,
            ' PhoneFormatSettings keeps its previous value.
            Dim p As New PhoneFormatSettings With {
                    .PhoneNumberFormatLength = Await GetNumericSetting("PhoneNumberFormatLength"),
                    .PhoneNumberFormatLengthGroup1 = Await GetNumericSetting("PhoneNumberFormatLengthGroup1"),
                    .PhoneNumberFormatLengthGroup2 = Await GetNumericSetting("PhoneNumberFormatLengthGroup2"),
                    .PhoneNumberFormatLengthGroup3 = Await GetNumericSetting("PhoneNumberFormatLengthGroup3"),
                    .PhoneNumberFormatNumbersOnly = Await GetBooleanSetting("PhoneNumberFormatNumbersOnly")
                }
            PhoneFormatSettings = p
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetNoSaleReasons() As Task
        Try
            ' The fetched reasons are copied into a new List; if the fetch fails, NoSaleReasons
            ' stays as it was.
            NoSaleReasons = New List(Of NoSaleReason)(Await HttpClient.GetNoSaleReasons)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetRefundReasons() As Task
        Try
            RefundReasons = New List(Of RefundReason)(Await HttpClient.GetRefundReasons)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

#Region "Lookup Lists"

    ''' <summary>
    ''' Get a list of RevenueCentersDescriptionValues for combo and picker boxes
    ''' </summary>
    ''' <returns>List of DescriptionIntegerValuePair</returns>
    Private Async Function GetRevenueCentersValueList() As Task(Of List(Of DescriptionIntegerValuePair))
        Try
            Dim l = New List(Of DescriptionIntegerValuePair)

            For Each r As RevenueCenter In Await HttpClient.RevenueCenters
                l.Add(New DescriptionIntegerValuePair With {
                    .Description = r.RevenueCenter1,
                    .Value = r.RevenueCenterId
                })
            Next

            Return l
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers get Nothing, not an empty list, when loading fails, so they must check for
            ' it.
            Return Nothing
        End Try
    End Function

#End Region

    Async Function GetSeatingCharts() As Task Implements IRepository.GetSeatingCharts

        Try

            Dim charts = Await HttpClient.GetSeatingCharts

            For Each s In charts
                ' The registry value is read again for each chart, but it is the same on every
                ' pass.
                Dim DefaultRoom = RegRead("SeatingChart", "DefaultRoom")
                ' A chart is the default only when its id matches the stored DefaultRoom and it is
                ' not disabled. For example, with DefaultRoom "3", chart 3 with Disable False gets
                ' True, chart 3 with Disable True gets False, and chart 4 gets False.
                s.IsDefault = If(DefaultRoom <> CStr(s.SeatingChartsId), False, s.Disable = False)
            Next

            Me.SeatingCharts = New ObservableCollection(Of SeatingChart)(charts)

            ' Details are fetched after SeatingCharts is replaced, so if this call fails, the
            ' charts are new while SeatingChartDetails keeps its old list.
            Dim chartDetails = Await HttpClient.GetSeatingChartDetails

            Me.SeatingChartDetails = New List(Of SeatingChartDetail)(chartDetails)

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

End Class
