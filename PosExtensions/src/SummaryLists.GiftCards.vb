' Lists GiftCards rows as GiftCard objects. For the current business day it keeps cards stamped
' after the last end of day; otherwise it keeps cards whose TimeDateStamp falls in the given
' range. The caller's Filters and an optional Top cap follow. The list is returned with the SQL
' text in a GiftCardsSummaryData, or Nothing after a logged exception.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Partial Public Class SummaryLists


  ''' <summary>
  ''' Populate Gift Cards Summary List
  ''' </summary>
  Public Shared Async Function GiftCardsList(ByVal IsCurrentBusinessDay As Boolean,
                                           ByVal SummaryDates As SummaryDates,
                                           ByVal Filters As String,
                                           ByVal RowCount As Integer) As Task(Of GiftCardsSummaryData)
    Try
      Dim sqlCmd As SqlCommand
      Dim tmp As String = String.Empty
      Dim GiftCardSummary As New GiftCardsSummaryData

      tmp = "Select * From GiftCards Where "

      If IsCurrentBusinessDay Then
        Dim lastEndOfDayInfo = Await Manager.EndOfDay.ManagerEndOfDay.GetLastEndOfDay()
        ' The cut-off is quoted and compared with a strict greater-than, so a card stamped exactly
        ' at the end of day is left out.
        tmp &= "TimeDateStamp >  '" & Utilities.DateTimeHelpers.StandardDate(lastEndOfDayInfo.LastEndOfDayDate) & "' "
      Else
        tmp &= "TimeDateStamp Between " & SummaryDates.strStartDateUS & " And " & SummaryDates.strEndDateUS & " "
      End If

      tmp &= Filters

      ' For example, RowCount 40 turns "Select * From" into "Select Top 40 * From".
      If RowCount > 0 Then tmp = tmp.Replace("* ", "Top " & RowCount.ToString & " * ")

      GiftCardSummary.Sql = tmp

      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(tmp, sqlConn)
        Using sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
          Dim i As Integer = 0
          While Await sqlDr.ReadAsync()
            Dim giftCardInfo As New GiftCard
            i += 1
            With giftCardInfo
              .GiftCardID = DbHelpers.IntOrDefault(sqlDr("GiftCardID"))
              .GiftCardStripe = DbHelpers.StringOrDefault(sqlDr("GiftCardStripe"))
              .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
              .Disable = DbHelpers.BoolOrDefault(sqlDr("Disable"))
              .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
              ' Expires is read with Now passed as the second argument, like the creation stamp.
              .Expires = DbHelpers.DateOrDefault(sqlDr("Expires"), Now)
              .VoidBy = DbHelpers.IntOrDefault(sqlDr("VoidBy"))
              .PinNumber = DbHelpers.IntOrDefault(sqlDr("PinNumber"))
              .VoidReason = DbHelpers.StringOrDefault(sqlDr("VoidReason"))
              .GiftCardTypeID = DbHelpers.IntOrDefault(sqlDr("GiftCardTypeID"))
            End With

            GiftCardSummary.Data.Add(giftCardInfo)

            If RowCount > 0 Then
              ' The counter stops the loop once RowCount cards have been added.
              If i >= RowCount Then Exit While
            End If
          End While

          sqlCmd.Dispose()
          sqlDr.Close()
        End Using
        sqlConn.Close()
        sqlConn.Dispose()
      End Using
      ' The list is returned after the Using blocks have closed the reader and connection.
      Return GiftCardSummary
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing marks failure to the caller.
      Return Nothing
    End Try
  End Function

End Class
