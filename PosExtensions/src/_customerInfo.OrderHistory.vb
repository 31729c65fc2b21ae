' Returns a customer's highest-numbered tickets, each with its order header and detail lines, and
' reads the business name and address settings into a report header. OrderHistory first gets the
' customer's detail ids, joins them into one OR'd WHERE clause, reads up to recordLimit TicketIds
' in descending order, and loads each ticket through OrderEntry. Both functions log exceptions;
' OrderHistory then returns Nothing, while the header helper returns an empty header.
Imports System.Runtime.CompilerServices
Imports LormeTia
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Text
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Partial Public Class _customerInfo


    Public Shared Async Function OrderHistory(ByVal customerId As Integer, ByVal recordLimit As Integer, itemNameLength As Integer) As Task(Of IEnumerable(Of OrderWithDetails))
        Try

            Dim returnValue As New List(Of OrderWithDetails)
            Dim strWhere As String = ""

            Dim custDetailsList = Await GetCustomerDetailIds(customerId)

            ' Returning early matters: with no ids, the trim below would ask Left for a negative
            ' length and fail.
            If custDetailsList.Count = 0 Then
                Return New List(Of OrderWithDetails)
            End If

            For Each id In custDetailsList
                strWhere &= " CustomerDetailsId = " & id & " Or"
            Next
            ' Drops the final "Or"; for ids 5 and 9 the text " CustomerDetailsId = 5 Or
            ' CustomerDetailsId = 9 Or" becomes " CustomerDetailsId = 5 Or CustomerDetailsId = 9
            ' ".
            strWhere = Left(strWhere, Len(strWhere) - 2) & " "

            Dim strSql As String = ""

            ' Top with Order By TicketId Desc keeps only the recordLimit tickets with the largest
            ' ids.
            strSql = "Select Top " & recordLimit & " TicketId From Tickets "
            strSql &= "Where " & strWhere & " Order By TicketId Desc"

            Using cn As New SqlConnection(ConnString(False))
                cn.Open()
                Using cmd As New SqlCommand(strSql, cn)
                    Using rd As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        Dim oneOrder As OrderWithDetails
                        Do While Await rd.ReadAsync()
                            oneOrder = New OrderWithDetails
                            With oneOrder
                                ' Each ticket row starts two more awaited lookups, one for the
                                ' header and one for the lines, so the cost grows with
                                ' recordLimit.
                                .Order = Await OrderEntry.GetOrder(Convert.ToInt32(rd.Item("TicketId")))
                                For Each det In Await OrderEntry.GetOrderDetails(Convert.ToInt32(rd.Item("TicketId")), itemNameLength, False, "")
                                    .OrderDetails.Add(det)
                                Next

                            End With
                            returnValue.Add(oneOrder)
                        Loop

                        rd.Close()

                    End Using
                End Using
            End Using

            Return returnValue

        Catch ex As Exception
            WriteErrorLog(ex)
            ' Callers get Nothing here but an empty list when the customer has no detail ids, so
            ' both cases need checking.
            Return Nothing
        End Try
    End Function

    Private Shared Async Function GetMiniReportHeaderText() As Task(Of MiniReportHeaderText)
        Try
            Dim miniHeadText As New MiniReportHeaderText

            With miniHeadText
                ' Each setting falls back to an empty string when absent.
                .BusinessName = Await Utilities.MiscUtilities.GetString("BusinessName", "")
                .BusinessAddress = Await Utilities.MiscUtilities.GetString("BusinessAddress", "")
                .BusinessAddressLine2 = Await Utilities.MiscUtilities.GetString("BusinessAddressLine2", "")
                .BusinessCity = Await Utilities.MiscUtilities.GetString("BusinessCity", "")
                .BusinessRegion = Await Utilities.MiscUtilities.GetString("BusinessRegion", "")
                .BusinessPostalCode = Await Utilities.MiscUtilities.GetString("BusinessPostalCode", "")
                .BusinessTelephone = Await Utilities.MiscUtilities.GetString("BusinessTelephone", "")

            End With

            Return miniHeadText

        Catch ex As Exception
            WriteErrorLog(ex)
            Return New MiniReportHeaderText
        End Try

    End Function


End Class
