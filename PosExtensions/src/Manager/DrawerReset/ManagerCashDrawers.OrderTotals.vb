' Builds the figures used when reviewing or resetting a cash drawer: when the drawer was last
' reset, the running and settled ticket totals, and the sum of cash drops. Each function opens its
' own SQL Server connection from ConnectionString.ConnString(False), runs one query and returns a
' value. The functions share no state and can be called in any order. On any exception the error
' goes to WriteErrorLog, and the caller gets an empty string or 0.0 instead of an exception.
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.Common
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient


Namespace Manager.DrawerReset

	Partial Public Class ManagerCashDrawers

#Region "Private Methods"

		''' <summary>
		''' Returns the newest reset time for one drawer on one terminal as display text, or the
		''' translated "NEVER" when the log has no matching row.
		''' </summary>
		Private Shared Async Function LastDrawerReset(cashDrawerId As Integer, posStationId As Integer) As Task(Of String)

			Try
                Dim lastReset As String = String.Empty
                ' Top 1 with Order By DrawerResetId Desc picks the highest reset id, not the
                ' latest TimeDateStamp, so the loop below reads at most one row.
                Dim strSql As String = "SELECT Top 1 TimeDateStamp From DrawerResetLog Where TerminalId = " & posStationId
                strSql &= " And CashDrawerId = " & cashDrawerId & " Order By DrawerResetId Desc"
                Dim dataReader As SqlDataReader
                Using connection As New SqlConnection(ConnectionString.ConnString(False))

                    connection.Open()
                    Dim cmdS As New SqlCommand(strSql, connection)
                    dataReader = Await cmdS.ExecuteReaderAsync()
                    If dataReader.HasRows Then
						Do While Await dataReader.ReadAsync()
                            ' Combines the culture's short date with a 12-hour time, so a 3:05 PM
                            ' stamp ends in "3:05 PM".
                            lastReset = CDate(dataReader.Item("TimeDateStamp")).ToShortDateString & " " & Strings.Format(dataReader.Item("TimeDateStamp"), "h:mm tt").ToString
						Loop
					Else
                        lastReset = Await _translations.TranStr(eScreenID.Generic, "NEVER")
                    End If
                    cmdS.Dispose()
					dataReader.Close()
					connection.Close()
                    connection.Dispose()
                End Using

				Return lastReset
			Catch ex As Exception
				WriteErrorLog(ex)
            End Try
            ' Reached only after the Catch, so callers see an empty string on failure, not
            ' "NEVER".
            Return String.Empty

        End Function

		''' <summary>
		''' Sums tickets still open in the current drawer period, meaning not archived, not voided
		''' and not yet included in a drawer reset.
		''' </summary>
		Private Shared Async Function OrdersTotal(vatTax As Boolean) As Task(Of Double)

			'get Total Of Orders Subtotal+tax1+tax2+ -discount + gratuity + delivery charge
			Try
                Dim totalAmount As Double = 0.0R
                ' SQL Sum gives NULL when no ticket matches. DoubleOrDefault is given 0.0 as the
                ' fallback for that case.
                Dim strSql As String = "SELECT Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]-[Discount]+[GratuityAmount]+[DeliveryCharge]+[SurchargeAmount]) AS TotalSales FROM Tickets WHERE Tickets.Archived=0 AND Tickets.DrawerReset=0 AND Tickets.Void=0"
                If vatTax Then
                    ' With VAT the tax columns are dropped from the expression. A ticket with
                    ' Subtotal 10, Tax1 1 and Discount 2 counts as 9 normally and as 8 here. The
                    ' Replace only works while the tax terms appear in exactly this order and
                    ' spelling.
                    strSql = strSql.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)
                End If
                Dim dataReader As SqlDataReader
                Using connection As New SqlConnection(ConnectionString.ConnString(False))

                    connection.Open()
                    Dim cmdS As New SqlCommand(strSql, connection)
                    dataReader = Await cmdS.ExecuteReaderAsync()

					Do While Await dataReader.ReadAsync()
						totalAmount = DbHelpers.DoubleOrDefault(dataReader.Item("TotalSales"), 0.0R)
					Loop

                    cmdS.Dispose()
                    dataReader.Close()
                    connection.Close()
					connection.Dispose()
                End Using
				Return totalAmount
			Catch ex As Exception
				WriteErrorLog(ex)
				Return 0.0R
			End Try

        End Function

		''' <summary>
		''' Same sum as OrdersTotal but keyed on Settled=1 and without the DrawerReset filter.
		''' Settled tickets from before an earlier reset still count as long as they are not
		''' archived.
		''' </summary>
		Private Shared Async Function SettledOrdersTotal(vatTax As Boolean) As Task(Of Double)

			'get Total Of Orders Subtotal+tax1+tax2+ -discount + gratuity + delivery charge
			Try
                Dim totalAmount As Double = 0.0R
                Dim strSql As String = "SELECT Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]-[Discount]+[GratuityAmount]+[DeliveryCharge]+[SurchargeAmount]) AS TotalSales FROM Tickets WHERE Tickets.Archived=0 And Tickets.Void=0 And Tickets.Settled=1"
                If vatTax Then
                    strSql = strSql.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)
                End If
                Dim dataReader As SqlDataReader
                Using connection As New SqlConnection(ConnectionString.ConnString(False))
                    connection.Open()
                    Dim cmdS As New SqlCommand(strSql, connection)
                    dataReader = Await cmdS.ExecuteReaderAsync()
					Do While Await dataReader.ReadAsync()
						totalAmount = DbHelpers.DoubleOrDefault(dataReader.Item("TotalSales"), 0.0R)
					Loop
                    cmdS.Dispose()
                    dataReader.Close()
                    connection.Close()
                    connection.Dispose()
                End Using
				Return totalAmount
			Catch ex As Exception
				WriteErrorLog(ex)
				Return 0.0R
			End Try

		End Function

        ''' <summary>
        ''' Limited to the given drawer and terminal, and only to drops not yet archived or swept up
        ''' by a reset.
        ''' </summary>
        Private Shared Async Function CashDropsTotal(cashDrawerId As Integer, posStationId As Integer) As Task(Of Double)

            'calculate total cash drops and payouts (negative number)
			Try
                Dim totalAmount As Double = 0.0R
                Dim strSql As String = "SELECT Amount, UserId FROM CashDrops Where "
                strSql &= "(((Archived) = 0) And ((DrawerReset) = 0) "
                strSql &= "And ((CashDrawerId) = " & cashDrawerId & ") "
                strSql &= "And ((TerminalId) = " & posStationId.ToString & ")) "
                Dim dataReader As SqlDataReader
                Using connection As New SqlConnection(ConnectionString.ConnString(False))
                    connection.Open()
                    Dim cmdS As New SqlCommand(strSql, connection)
                    dataReader = Await cmdS.ExecuteReaderAsync()
					Do While Await dataReader.ReadAsync()
						' Adds every row's Amount, so signed payout rows reduce the total
						' directly. A row with no value adds 0.0.
						totalAmount += DbHelpers.DoubleOrDefault(dataReader.Item("Amount"), 0.0R)
					Loop
                    cmdS.Dispose()
                    dataReader.Close()
                    connection.Close()
					connection.Dispose()
                End Using
                Return totalAmount

            Catch ex As Exception
                ' A failed query reads as a 0.0 total, which cannot be told apart from a drawer
                ' that has no drops.
                WriteErrorLog(ex)
                Return 0.0R
            End Try

        End Function

#End Region

	End Class

End Namespace
