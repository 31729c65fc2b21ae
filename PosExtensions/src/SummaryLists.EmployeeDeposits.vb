' Lists cash deposits made by drivers or by servers. isDriver picks the DriverDeposits or
' ServerDeposits table and the matching id column, and both kinds come back as
' EmployeeBankDepositInfo. Rows are limited to unarchived ones or to a date range, followed by the
' caller's filters and an optional Top cap. The list and its SQL are returned together, or Nothing
' after a logged exception.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Partial Public Class SummaryLists


  ''' <summary>
  ''' Populate Employee Bank Deposits Summary List
  ''' </summary>
  Public Shared Async Function EmployeeDepositsList(ByVal isCurrentBusinessDay As Boolean,
                                              ByVal summaryDates As SummaryDates,
                                              ByVal filters As String,
                                              ByVal rowCount As Integer,
                                              ByVal isDriver As Boolean) As Task(Of EmployeeBankDepositsSummaryData)
    Try
      ' local variables
      Dim sqlCmd As SqlCommand
      Dim sql As String = String.Empty

      ' data object
      Dim EmployeeDepositsSummary As New EmployeeBankDepositsSummaryData

      'search query
      sql = "Select * From " & If(isDriver, "DriverDeposits", "ServerDeposits") & " Where "

      'choose dates 
      If isCurrentBusinessDay Then
        ' The current business day is chosen by the Archived flag; the same condition is used for
        ' either table.
        sql &= "Archived = 0 "
      Else
        sql &= "TimeDateStamp Between " & summaryDates.strStartDateUS & " And " & summaryDates.strEndDateUS & " "
      End If

      sql &= filters

      'number of rows returned
      If rowCount > 0 Then sql = sql.Replace("* ", "Top " & rowCount.ToString & " * ")

      ' set SQL
      EmployeeDepositsSummary.Sql = sql

      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(sql, sqlConn)

        ' This reader is not in a Using block; it is closed explicitly after the loop.
        Dim sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
        Dim i As Integer = 0

        While Await sqlDr.ReadAsync()
          Dim employeeDepositInfo As New EmployeeBankDepositInfo
          i += 1
          With employeeDepositInfo
            ' A driver row's DriverDepositID is also stored in ServerDepositId, so consumers read
            ' one property whichever table was queried.
            If isDriver Then
              .ServerDepositId = DbHelpers.IntOrDefault(sqlDr("DriverDepositID"))
            Else
              .ServerDepositId = DbHelpers.IntOrDefault(sqlDr("ServerDepositId"))
            End If

            .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
            ' The table's TerminalId column is stored as PosStationId.
            .PosStationId = DbHelpers.IntOrDefault(sqlDr("TerminalId"))
            .CashDrawerId = DbHelpers.IntOrDefault(sqlDr("CashDrawerId"))
            .Archived = DbHelpers.BoolOrDefault(sqlDr("Archived"))
            .DrawerReset = DbHelpers.BoolOrDefault(sqlDr("DrawerReset"))
            .Amount = DbHelpers.DoubleOrDefault(sqlDr("Amount"))
            .Void = DbHelpers.BoolOrDefault(sqlDr("Void"))
            .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
            .EndShift = DbHelpers.BoolOrDefault(sqlDr("EndShift"))
          End With

          EmployeeDepositsSummary.Data.Add(employeeDepositInfo)
          If rowCount > 0 Then
            ' rowCount 15 stops the loop after the fifteenth deposit.
            If i >= rowCount Then Exit While
          End If
        End While

        sqlCmd.Dispose()
        sqlDr.Close()
        sqlConn.Close()
        sqlConn.Dispose()
        ' The list is returned from inside the Using block, which closes the connection as control
        ' leaves it.
        Return EmployeeDepositsSummary
      End Using
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing marks failure to the caller.
      Return Nothing
    End Try
  End Function
End Class
