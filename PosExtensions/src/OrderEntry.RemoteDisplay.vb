' Writes the display label and phone number for one ticket into that ticket's existing
' RemoteDisplayLog row. The label comes from the seating chart, the customer, or the bar tab,
' depending on the order type. Any exception is logged and not rethrown, so callers never see a
' failure.
Imports System.Threading.Tasks
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Partial Public Class OrderEntry



    Public Shared Async Function UpdateRemoteDisplayLog(o As LormeTia.Ticket) As Task
        Try
            Dim s As String = String.Empty
            Dim sTableName As String = "-"
            Dim sTelNbr As String = "-"
            Dim sSql As String = String.Empty
            ' The checks run in order and the first match wins. For example, with ShowRooms true
            ' and SeatingChartText "12", the label becomes "TABLE 12" and the phone stays "-",
            ' even if the order type also shows phone numbers.
            If If(Not Information.IsNothing(o.OrderType), o.OrderType.ShowRooms, False) AndAlso Strings.Len(Strings.Trim(o.SeatingChartText)) > 0 Then
                sTableName = "TABLE " & o.SeatingChartText 'Short Version to prevent scrolling Removed for 9.61 & Add Back If Not OrderType.ShowRooms)
            ElseIf Not Information.IsNothing(o.OrderType) AndAlso o.OrderType.ShowPhoneNumber Then
                ' A name or phone number of one character or less falls back to "-".
                sTableName = If(Strings.Len(o.Customer.FullNameText) > 1, PrepPrinterHelpers.CleanNameAddress(o.Customer.FullNameText), "-")
                sTelNbr = If(Strings.Len(o.Customer.PhoneNumberFormatted) > 1, o.Customer.PhoneNumberFormatted, "-")
            ElseIf o.BarTab.BarTabId > 0 Then
                sTableName = If(Strings.Len(o.BarTab.CustomerName) > 0, "BAR TAB " & o.BarTab.CustomerName, "-")
            End If
            sSql = "Update RemoteDisplayLog Set OrderTypeId = " & o.OrderTypeId & ", "
            ' Both values are cut to their first 20 characters before escaping, so a 25-character
            ' name keeps only its first 20.
            sSql &= "CustomerName = '" & DatabaseRoutines.CleanSql(Strings.Left(sTableName, 20)) & "', PhoneNumber = '" & DatabaseRoutines.CleanSql(Strings.Left(sTelNbr, 20)) & "' "
            sSql &= "Where TicketId = " & o.OrderId
            Await mAdo.SqlExecuteAsync(sSql)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
