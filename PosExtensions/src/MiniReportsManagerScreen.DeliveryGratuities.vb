' Builds two plain-text report sections, one listing per-order delivery charges and one listing
' mandatory gratuities, for tickets that are neither archived nor void. Each method opens its own
' AppDBContext, loads the matching tickets, writes one line per ticket, and ends with a separator
' and a total. Labels are translated for the Report screen. The text is wrapped in a
' MiniReportInfo with an empty Sql. On any exception the error is logged and Nothing is returned,
' so callers must allow for a null result.
Imports System.Data.Entity
Imports System.Environment
Imports System.Security
Imports System.Transactions
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StaticFunctions
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Partial Public Class MiniReportsManagerScreen

    Public Async Function DeliveryChargeDetails() As Task(Of MiniReportInfo)
        Try
            Using MyAppDBContext As New AppDBContext
                Dim TotalCharges As Double = 0
                Dim StrTicket = Await _translations.TranStr(eScreenID.Report, "ORDER")
                Dim StrTotal = Await _translations.TranStr(eScreenID.Report, "TOTAL")
                Dim MyStr As String = NewLine
                Dim StrReason As String
                Dim X As Ticket

                ' Only charges strictly above zero are loaded, so zero-charge tickets never
                ' appear; the list is fetched in full before any formatting.
                Dim Q = Await MyAppDBContext.Tickets.Where(Function(tkt) tkt.Archived = False AndAlso tkt.[Void] = False AndAlso tkt.DeliveryCharge > 0).ToListAsync

                If Q.Count > 0 Then
                    ' add up the delivery charges and list each order.
                    For Each X In Q
                        ' Running total, e.g. charges 2.50 and 3.00 print a TOTAL line of 5.50.
                        TotalCharges += X.DeliveryCharge
                        MyStr &= ExpandLineRpt("   " & StrTicket & " #" & X.TicketId, FormatCurrency(X.DeliveryCharge)) & NewLine
                    Next

                    MyStr &= ExpandLineRpt("   ", "=====") & NewLine
                    MyStr &= ExpandLineRpt("   " & StrTotal, FormatCurrency(TotalCharges)) & NewLine
                Else
                    ' With no matches the text keeps its leading NewLine, followed by the message
                    ' centred at width 40.
                    StrReason = MyStr

                    MyStr = StrReason & CenterLineRpt(Await _translations.TranStr(eScreenID.Report, "NO DELIVERY CHARGES FOUND"), 40)
                End If

                MyStr &= NewLine
                ' ReportText always begins and ends with NewLine.
                Return New MiniReportInfo With {.Sql = "", .ReportText = MyStr}
            End Using

        Catch ex As Exception
            ' Logged only; control falls through to Return Nothing.
            Call ErrorLog.WriteErrorLog(ex)
        End Try

        Return Nothing
    End Function

    Public Async Function GratuityDetails() As Task(Of MiniReportInfo)
        Try
            Using MyAppDBContext As New AppDBContext
                Dim TotalGrats As Double = 0
                Dim StrTicket = Await _translations.TranStr(eScreenID.Report, "ORDER")
                Dim StrTotal = Await _translations.TranStr(eScreenID.Report, "TOTAL")
                Dim MyStr As String = NewLine
                Dim StrReason As String
                Dim X As Ticket

                ' Same filter as delivery charges, but on GratuityAmount above zero.
                Dim Q = Await MyAppDBContext.Tickets.Where(Function(tkt) tkt.Archived = False AndAlso tkt.[Void] = False AndAlso tkt.GratuityAmount > 0).ToListAsync

                If Q.Count > 0 Then
                    ' add up the gratuities and list each order.
                    For Each X In Q
                        TotalGrats += X.GratuityAmount
                        MyStr &= ExpandLineRpt("   " & StrTicket & " #" & X.TicketId, FormatCurrency(X.GratuityAmount)) & NewLine
                    Next

                    MyStr &= ExpandLineRpt("   ", "=====") & NewLine
                    MyStr &= ExpandLineRpt("   " & StrTotal, FormatCurrency(TotalGrats)) & NewLine
                Else
                    StrReason = MyStr

                    ' Mirrors the empty case of DeliveryChargeDetails with the gratuity message.
                    MyStr = StrReason & CenterLineRpt(Await _translations.TranStr(eScreenID.Report, "NO MANDATORY GRATUITIES FOUND"), 40)
                End If

                MyStr &= NewLine
                Return New MiniReportInfo With {.Sql = "", .ReportText = MyStr}
            End Using

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try

        Return Nothing
    End Function

End Class
