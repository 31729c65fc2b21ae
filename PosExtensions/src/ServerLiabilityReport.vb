' Holds the state shared by the ServerLiabilityReport partial methods: the section builders write
' their running totals and open orders into these fields, and ServerLiabilityReportInfo reads them
' to compute each server's liability.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.OrderFunctions
Imports SettingsHelpers

Partial Public Class ServerLiabilityReport

#Region " Global Declarations "

    ''' <summary>
    ''' Filled by strTicketDetails and copied into the report result.
    ''' </summary>
    Private openOrders As New List(Of LiabilityReportOpenOrderInfo)

    Private reportHeaderText As MiniReportHeaderText
    Private creditCardFees As Double
    Private cashAlreadyPaidOut As Double
    Private ordersTotal As Double
    Private depositsTotal As Double
    Private mandatoryGratuitiesTotal As Double
    Private nonCashGratuitiesTotal As Double
    Private transactionsTotal As Double

#End Region

#Region " Initialize "

    Public Sub New(ByVal miniReportHeaderText As MiniReportHeaderText)
        Try
            Me.reportHeaderText = miniReportHeaderText
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, ".ctor")
        End Try
    End Sub

#End Region

End Class
