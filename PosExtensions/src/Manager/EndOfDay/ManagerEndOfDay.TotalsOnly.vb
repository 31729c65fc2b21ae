' Gathers lookup values and end-of-day figures from the POS database for the manager's end-of-day
' screen. Each query helper opens its own connection on ConnString, runs one command, reads the
' rows and closes everything before returning. On any exception a helper logs through
' WriteErrorLog and returns an empty string or Nothing instead of throwing. EndOfDayTotalsOnly
' awaits its aggregate helpers one after another and folds them into a single EndOfDayInfo grand
' total.
Imports System.Threading.Tasks
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports PosExtensions.Common
Imports System.Data.SqlClient
Imports System.Collections
Imports PosExtensions.Reports.ReportDefinitions
Imports System.Linq.Dynamic
Imports System.IO.Ports
Imports PosExtensions.Manager.Customers
Imports PosExtensions.Manager.Orders
Imports PosExtensions.Manager.SalesItems
Imports Microsoft.VisualBasic
Imports PosExtensions.Manager.Settings
Imports Welsanex.Core.ViewModels
Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay
    ''' <summary>
    ''' Returns the translated description of the item type with the given id, or an empty string
    ''' when no row matches or the query fails.
    ''' </summary>
    Private Shared Async Function FormatItemTypeParentDescription(itemType As Integer) As Task(Of String)
        Try

            Dim itemTypeDescription As String = String.Empty
            Dim dataReader As SqlDataReader
            Dim sqlCommand As SqlCommand
            Dim sqlConnection As SqlConnection
            Dim sqlStr As String = "Select * From ItemTypes Where ItemTypeId = " & itemType

            sqlConnection = New SqlConnection(ConnString)
            sqlConnection.Open()
            sqlCommand = New SqlCommand(sqlStr, sqlConnection)

            dataReader = Await sqlCommand.ExecuteReaderAsync
            If dataReader.HasRows Then

                While Await dataReader.ReadAsync()
                    ' Each row read overwrites the result, so if several rows match, the last one
                    ' read decides the description.
                    itemTypeDescription = Await _translations.TranStr(eScreenID.GlobalForAllScreens, Convert.ToString(dataReader("ItemTypeDescription")))
                End While
            End If

            sqlCommand.Dispose()
            dataReader.Close()
            sqlConnection.Close()
            sqlConnection.Dispose()

            Return itemTypeDescription
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds the column name from the id, so taxTypeId 2 reads column Tax2Abb from the row whose
    ''' TaxRateId is 1.
    ''' </summary>
    Private Shared Async Function GetTaxAbbreviation(taxTypeId As Integer) As Task(Of String)
        Try
            Dim taxValue As String = String.Empty
            Dim dataReader As SqlDataReader
            Dim sqlCommand As SqlCommand
            Dim sqlConnection As SqlConnection
            Dim sqlStr As String = "Select Tax" & taxTypeId & "Abb From Taxes Where TaxRateId = 1"

            sqlConnection = New SqlConnection(ConnString)
            sqlConnection.Open()
            sqlCommand = New SqlCommand(sqlStr, sqlConnection)
            dataReader = Await sqlCommand.ExecuteReaderAsync
            If dataReader.HasRows Then

                While Await dataReader.ReadAsync()
                    ' Reads the first column by position and passes "TAX" as the default to
                    ' StringOrDefault.
                    taxValue = DbHelpers.StringOrDefault(dataReader(0), "TAX")
                End While
            End If

            sqlCommand.Dispose()
            dataReader.Close()
            sqlConnection.Close()
            sqlConnection.Dispose()

            Return taxValue
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Collects ids of tickets that are not settled, archived, voided or delayed. No matches yields
    ''' an empty list, while an error yields Nothing, so callers must tell the two apart.
    ''' </summary>
    Public Shared Async Function EndOfDayOrdersToVoid() As Task(Of IEnumerable(Of Integer))
        Try

            Dim itemInfo As New List(Of Integer)
            Dim dataReader As SqlDataReader
            Dim sqlCommand As SqlCommand
            Dim sqlConnection As SqlConnection
            Const sqlStr As String = "Select TicketId From Tickets Where Settled = 0 And Archived = 0 And Void = 0 And DelayOrder = 0"

            sqlConnection = New SqlConnection(ConnString)
            sqlConnection.Open()
            sqlCommand = New SqlCommand(sqlStr, sqlConnection)

            dataReader = Await sqlCommand.ExecuteReaderAsync
            If dataReader.HasRows Then
                While Await dataReader.ReadAsync()
                    itemInfo.Add(Convert.ToInt32(dataReader("TicketId")))
                End While
            End If

            sqlCommand.Dispose()
            dataReader.Close()
            sqlConnection.Close()
            sqlConnection.Dispose()

            Return itemInfo
        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Public Shared Async Function EndOfDayTotalsOnly(vatTax As Boolean, endOfDayIncludeScheduledOrders As Boolean) As Task(Of EndOfDayInfo)
        Try
            Dim sales As EndOfDayInfo = New EndOfDayInfo()
            ' itemInfo and sales refer to the same object, so values set inside the With block are
            ' what sales returns.
            Dim itemInfo As EndOfDayInfo = sales
            With itemInfo
                ' Only the settled count ignores the scheduled-orders flag; every other total
                ' passes it through.
                .OrdersSettledCount = Await EndOfDaySettledOrdersCount()
                .OrdersCount = Await EndOfDayAllOrdersCount(endOfDayIncludeScheduledOrders)
                .OrdersSubtotal = Await EndOfDaySubtotal(endOfDayIncludeScheduledOrders)
                .DiscountsTotal = Await EndOfDayFixedDiscounts(endOfDayIncludeScheduledOrders)
                .DeliveryChargesTotal = Await EndOfDayDeliveryCharges(endOfDayIncludeScheduledOrders)
                .GratuitiesTotal = Await EndOfDayGratuities(endOfDayIncludeScheduledOrders)
                .SurchargesTotal = Await EndOfDaySurcharges(endOfDayIncludeScheduledOrders)
                ' CashPaidOut is not set in this method, so it keeps whatever value a new
                ' EndOfDayInfo starts with. Example: subtotal 100, discounts 10, delivery 5,
                ' gratuities 8, surcharges 2 and cash paid out 0 give 105.
                .GrandTotal = .OrdersSubtotal - .DiscountsTotal + .DeliveryChargesTotal + .GratuitiesTotal + .SurchargesTotal - .CashPaidOut
                ' Tax is added only when vatTax is False. With the figures above and a tax total
                ' of 7, the grand total becomes 112.
                If Not vatTax Then
                    With itemInfo
                        .GrandTotal += Await EndOfDayTax(endOfDayIncludeScheduledOrders)
                    End With
                End If
            End With
            Return sales
        Catch ex As Exception
            ' Callers receive Nothing on failure rather than a partly filled result.
            WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
End Namespace
