' Shared helpers that build text for mini reports. The pure formatting methods pad item names and
' numbers to fixed widths and turn an hour of the day into an hour-range label. The lookup methods
' each open their own SQL connection, run a one-parameter query by id and return the matching
' name, keeping the last row read. The report-section methods assemble a date-range header and a
' totals block from MiniReportFormat lines and _translations text. Nearly every method logs any
' exception through SettingsHelpers.ErrorLog and returns an empty string; sCardType returns "CC"
' instead. No state is shared between calls, and FormatItemTypeDescription calls
' FormatItemTypeParentDescription to prefix one parent level.
Imports System.Threading.Tasks 'PLEASE LEAVE THIS IMPORT
Imports System.Data.SqlClient
Imports LormeTia.Enums
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Public Class _miniReportHelpers
    Public Shared Function FifteenDigitItemName(ByVal strItemName As String) As String
        Try
            Dim sReturn As String
            Dim iTemp As Integer
            ' Left keeps at most the first 15 characters, so longer names are truncated and
            ' shorter ones are padded below; e.g. "Burger" becomes "BURGER" followed by 9 spaces,
            ' always 15 characters for any input that gets here.
            sReturn = Left(strItemName, 15)
            If Len(sReturn) < 15 Then
                For iTemp = 1 To 15 - Len(sReturn)
                    sReturn = sReturn & " "
                Next iTemp
            End If
            ' Uppercasing happens after padding, so only the letters change and the width stays
            ' 15.
            Return UCase(sReturn)
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    Public Shared Function FiveDigitNumber(ByVal lNumber As Integer) As String
        Try
            Dim sReturn As String
            Dim iTemp As Integer
            ' The padding target below is 6 characters, not 5: 42 becomes "42" plus 4 spaces.
            ' Values of 6 or more characters, including a minus sign, are returned unchanged and
            ' never truncated.
            sReturn = Convert.ToString(lNumber)
            If Len(sReturn) < 6 Then
                For iTemp = 1 To 6 - Len(sReturn)
                    sReturn = sReturn & " "
                Next iTemp
            End If
            Return sReturn
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    Public Shared Function HourToString(ByVal intHour As Integer) As String
        Try
            Dim strReturn As String = String.Empty
            ' Maps an hour 0 to 23 onto a one-hour range label, e.g. 13 gives "01:00 PM - 02:00
            ' PM". The AM/PM designator comes from the current culture through the "tt" format.
            ' Any hour outside 0 to 23 falls to Case Else and returns an empty string.
            Select Case intHour
                Case 0
                    Return Format(#12:00:00 AM#, "hh:mm tt") & " - " & Format(#1:00:00 AM#, "hh:mm tt")
                Case 1
                    Return Format(#1:00:00 AM#, "hh:mm tt") & " - " & Format(#2:00:00 AM#, "hh:mm tt")
                Case 2
                    Return Format(#2:00:00 AM#, "hh:mm tt") & " - " & Format(#3:00:00 AM#, "hh:mm tt")
                Case 3
                    Return Format(#3:00:00 AM#, "hh:mm tt") & " - " & Format(#4:00:00 AM#, "hh:mm tt")
                Case 4
                    Return Format(#4:00:00 AM#, "hh:mm tt") & " - " & Format(#5:00:00 AM#, "hh:mm tt")
                Case 5
                    Return Format(#5:00:00 AM#, "hh:mm tt") & " - " & Format(#6:00:00 AM#, "hh:mm tt")
                Case 6
                    Return Format(#6:00:00 AM#, "hh:mm tt") & " - " & Format(#7:00:00 AM#, "hh:mm tt")
                Case 7
                    Return Format(#7:00:00 AM#, "hh:mm tt") & " - " & Format(#8:00:00 AM#, "hh:mm tt")
                Case 8
                    Return Format(#8:00:00 AM#, "hh:mm tt") & " - " & Format(#9:00:00 AM#, "hh:mm tt")
                Case 9
                    Return Format(#9:00:00 AM#, "hh:mm tt") & " - " & Format(#10:00:00 AM#, "hh:mm tt")
                Case 10
                    Return Format(#10:00:00 AM#, "hh:mm tt") & " - " & Format(#11:00:00 AM#, "hh:mm tt")
                Case 11
                    Return Format(#11:00:00 AM#, "hh:mm tt") & " - " & Format(#12:00:00 PM#, "hh:mm tt")
                Case 12
                    Return Format(#12:00:00 PM#, "hh:mm tt") & " - " & Format(#1:00:00 PM#, "hh:mm tt")
                Case 13
                    Return Format(#1:00:00 PM#, "hh:mm tt") & " - " & Format(#2:00:00 PM#, "hh:mm tt")
                Case 14
                    Return Format(#2:00:00 PM#, "hh:mm tt") & " - " & Format(#3:00:00 PM#, "hh:mm tt")
                Case 15
                    Return Format(#3:00:00 PM#, "hh:mm tt") & " - " & Format(#4:00:00 PM#, "hh:mm tt")
                Case 16
                    Return Format(#4:00:00 PM#, "hh:mm tt") & " - " & Format(#5:00:00 PM#, "hh:mm tt")
                Case 17
                    Return Format(#5:00:00 PM#, "hh:mm tt") & " - " & Format(#6:00:00 PM#, "hh:mm tt")
                Case 18
                    Return Format(#6:00:00 PM#, "hh:mm tt") & " - " & Format(#7:00:00 PM#, "hh:mm tt")
                Case 19
                    Return Format(#7:00:00 PM#, "hh:mm tt") & " - " & Format(#8:00:00 PM#, "hh:mm tt")
                Case 20
                    Return Format(#8:00:00 PM#, "hh:mm tt") & " - " & Format(#9:00:00 PM#, "hh:mm tt")
                Case 21
                    Return Format(#9:00:00 PM#, "hh:mm tt") & " - " & Format(#10:00:00 PM#, "hh:mm tt")
                Case 22
                    Return Format(#10:00:00 PM#, "hh:mm tt") & " - " & Format(#11:00:00 PM#, "hh:mm tt")
                ' Hour 23 wraps to midnight, so its range ends at 12:00 AM rather than at a 24th
                ' hour.
                Case 23
                    Return Format(#11:00:00 PM#, "hh:mm tt") & " - " & Format(#12:00:00 AM#, "hh:mm tt")
                Case Else
                    Return strReturn
            End Select
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    Public Shared Async Function sCardType(ByVal lCardTypeId As Integer) As Task(Of String)
        Try
            ' The settings key is built from the id, so id 3 reads "CreditCardButton3"; an empty
            ' string is passed as the second argument.
            Dim sButtonName As String = Await PosExtensions.Utilities.MiscUtilities.GetString("CreditCardButton" & lCardTypeId, "")
            ' Asterisks are stripped from the configured button name so only the readable name
            ' appears on the report.
            Return sButtonName.Replace("*", String.Empty)
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Unlike the other helpers, a failure here yields the generic label "CC" instead of an
            ' empty string, so the report line still shows something.
            Return "CC"
        End Try
    End Function
    Public Shared Async Function TransactionTypeNameFromTransactionTypeId(ByVal lTransactionTypeId As Integer) As Task(Of String)
        Try
            Dim clsData As SqlDataReader
            Dim clsCommand As SqlCommand
            Dim Connection As SqlConnection
            Dim sReturn As String = String.Empty

            Dim strSelect As String = "Select TransactionType From TransactionTypes Where TransactionTypeId = @TransactionTypeId"

            ' Each lookup opens a fresh connection from ConnString(False) and closes it before
            ' returning, so callers need not manage connections.
            Connection = New SqlConnection(ConnectionString.ConnString(False))
            Using Connection
                Connection.Open()
                clsCommand = New SqlCommand(strSelect, Connection)
                clsCommand.Parameters.Add("@TransactionTypeId", SqlDbType.Int).Value = lTransactionTypeId
                clsData = Await clsCommand.ExecuteReaderAsync
                ' If several rows match, the last one read wins; if none match, the empty string
                ' set above is returned.
                While Await clsData.ReadAsync
                    sReturn = Common.DbHelpers.StringOrDefault(clsData("TransactionType"), String.Empty)
                End While

                ' Reader, command and connection are closed explicitly on the success path; if an
                ' exception skips these lines, End Using still disposes the connection.
                clsData.Close()
                clsCommand.Dispose()
                Connection.Close()
                Connection.Dispose()
            End Using

            ' Any "CREDIT CARD" inside the name is shortened to "CREDIT", so "CREDIT CARD" itself
            ' prints as "CREDIT".
            Return Replace(sReturn, "CREDIT CARD", "CREDIT")
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    Public Shared Async Function FormatItemTypeDescription(ByVal ItemType As Integer) As Task(Of String)
        Try
            Dim sTemp As String
            Dim clsData As SqlDataReader
            Dim clsCommand As SqlCommand
            Dim Connection As SqlConnection

            Dim strSelect As String = String.Empty
            sTemp = String.Empty
            ' All columns are read, but only ItemTypeDescription and ItemTypeParentCategoryId are
            ' used below.
            strSelect = "Select * From ItemTypes Where ItemTypeId = @ItemTypeId"
            Connection = New SqlConnection(ConnectionString.ConnString(False))
            Using Connection
                Connection.Open()
                clsCommand = New SqlCommand(strSelect, Connection)
                clsCommand.Parameters.Add("@ItemTypeId", SqlDbType.Int).Value = ItemType
                clsData = Await clsCommand.ExecuteReaderAsync
                While Await clsData.ReadAsync

                    ' OrElse means the parent id is only read when the description is not DBNull.
                    ' A DBNull description reaches TranStr as an empty string through
                    ' Convert.ToString. A DBNull parent id next to a non-null description makes
                    ' Convert.ToInt32 throw, so the method logs and returns an empty string.
                    If Common.DbHelpers.IsDBNullStd(clsData("ItemTypeDescription")) OrElse Convert.ToInt32(clsData("ItemTypeParentCategoryId")) = 0 Then
                        sTemp = Await _translations.TranStr(eScreenID.MiniReports, Convert.ToString(clsData("ItemTypeDescription")))
                    Else
                        ' A child type is shown as its translated parent description, a space,
                        ' then its own translated description; e.g. parent "DRINKS" and child
                        ' "HOT" give "DRINKS HOT". Only one parent level is added, because
                        ' FormatItemTypeParentDescription does not look further up.
                        sTemp = Await _miniReportHelpers.FormatItemTypeParentDescription(Convert.ToInt32(clsData("ItemTypeParentCategoryId"))) & " " & Await _translations.TranStr(eScreenID.MiniReports, Convert.ToString(clsData("ItemTypeDescription")))
                    End If

                End While
                clsData.Close()
                clsCommand.Dispose()
                Connection.Close()
                Connection.Dispose()
            End Using

            Return sTemp
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Runs the same ItemTypes query as FormatItemTypeDescription but returns only the translated
    ''' description, ignoring the row's parent. An unknown id returns an empty string.
    ''' </summary>
    Public Shared Async Function FormatItemTypeParentDescription(ByVal ItemType As Integer) As Task(Of String)
        Try
            Dim sTemp As String
            Dim clsData As SqlDataReader
            Dim clsCommand As SqlCommand
            Dim Connection As SqlConnection

            Dim strSelect As String = String.Empty
            sTemp = String.Empty
            strSelect = "Select * From ItemTypes Where ItemTypeId = @ItemTypeId"
            Connection = New SqlConnection(ConnectionString.ConnString(False))
            Using Connection
                Connection.Open()
                clsCommand = New SqlCommand(strSelect, Connection)
                clsCommand.Parameters.Add("@ItemTypeId", SqlDbType.Int).Value = ItemType
                clsData = Await clsCommand.ExecuteReaderAsync
                While Await clsData.ReadAsync
                    sTemp = Await _translations.TranStr(eScreenID.MiniReports, Convert.ToString(clsData("ItemTypeDescription")))
                End While
                clsData.Close()
                clsCommand.Dispose()
                Connection.Close()
                Connection.Dispose()
            End Using

            Return sTemp
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    Public Shared Async Function GetInvUnitAbb(ByVal lInventoryId As Integer) As Task(Of String)
        Try
            Dim sReturn As String = String.Empty
            Dim clsData As SqlDataReader
            Dim clsCommand As SqlCommand
            Dim Connection As SqlConnection

            Dim strSelect As String = String.Empty

            ' The inner join returns no row when the inventory item has no matching unit, in which
            ' case the empty default is returned.
            strSelect = "SELECT InventoryUnits.InventoryUnitAbbreviation FROM InventoryUnits INNER JOIN Inventory ON InventoryUnits.InventoryUnitId = "
            strSelect = strSelect & "Inventory.InventoryUnitId WHERE Inventory.InventoryId = @InventoryId"
            Connection = New SqlConnection(ConnectionString.ConnString(False))
            Using Connection
                Connection.Open()
                clsCommand = New SqlCommand(strSelect, Connection)
                clsCommand.Parameters.Add("@InventoryId", SqlDbType.Int).Value = lInventoryId
                clsData = Await clsCommand.ExecuteReaderAsync
                While Await clsData.ReadAsync

                    ' A DBNull abbreviation yields an empty string rather than the text
                    ' Convert.ToString would give for a null value.
                    If Not Common.DbHelpers.IsDBNullStd(clsData("InventoryUnitAbbreviation")) Then
                        sReturn = Convert.ToString(clsData("InventoryUnitAbbreviation"))
                    Else
                        sReturn = String.Empty
                    End If

                End While
                clsData.Close()
                clsCommand.Dispose()
                Connection.Close()
                Connection.Dispose()
            End Using
            Return sReturn
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Same single-row lookup pattern as TransactionTypeNameFromTransactionTypeId, but the name is
    ''' returned without any text replacement.
    ''' </summary>
    Public Shared Async Function GetOrderTypeNameFromID(ByVal OrderTypeId As Integer) As Task(Of String)
        Try
            Dim clsData As SqlDataReader
            Dim clsCommand As SqlCommand
            Dim Connection As SqlConnection
            Dim sReturn As String = String.Empty

            Dim strSelect As String = "Select OrderType From OrderTypes Where OrderTypeId = @OrderTypeId"

            Connection = New SqlConnection(ConnectionString.ConnString(False))
            Using Connection
                Connection.Open()
                clsCommand = New SqlCommand(strSelect, Connection)
                clsCommand.Parameters.Add("@OrderTypeId", SqlDbType.Int).Value = OrderTypeId
                clsData = Await clsCommand.ExecuteReaderAsync
                While Await clsData.ReadAsync
                    sReturn = Common.DbHelpers.StringOrDefault(clsData("OrderType"), String.Empty)
                End While
                clsData.Close()
                clsCommand.Dispose()
                Connection.Close()
                Connection.Dispose()
            End Using
            Return sReturn
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    Public Shared Async Function PrintDateRange(ByVal strStartDateLocal As String, ByVal strEndDateLocal As String) As Task(Of String)
        Try
            ' The header starts and, at the return below, ends with an extra vbCr, so the two date
            ' lines are framed by blank lines in the report text.
            Dim sReturn As String = vbCr
            ' Convert.ToDateTime parses the string with the current culture; an unparsable value
            ' throws, so the whole header is replaced by an empty string after logging.
            sReturn = sReturn & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MiniReports, "START") & _
                ": " & Convert.ToDateTime(strStartDateLocal).ToShortDateString & " " & Convert.ToDateTime(strStartDateLocal).ToLongTimeString, 40) & vbCr
            ' The END line gets two leading spaces before centering within 40 characters, which
            ' shifts its centered position relative to the START line.
            sReturn = sReturn & MiniReportFormat.CenterLineRpt("  " & Await _translations.TranStr(eScreenID.MiniReports, "END") & _
                ": " & Convert.ToDateTime(strEndDateLocal).ToShortDateString & " " & Convert.ToDateTime(strEndDateLocal).ToLongTimeString, 40) & vbCr
            Return sReturn & vbCr
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    Public Shared Async Function SalesTotalsSummary(ByVal grandTotal As Double, ByVal orderCount As Integer, _
                                                    ByVal sumSubtotal As Double, ByVal surcharges As Double, ByVal gratuities As Double, _
                                                    ByVal deliveryCharges As Double, ByVal discounts As Double, _
                                                    ByVal taxTotal As Double) As Task(Of String)
        Try
            Dim strReturn As String = String.Empty
            ' The whole totals block is printed only when grandTotal is above zero; a zero or
            ' negative total yields just a single vbCr. Order count, subtotal, tax and report
            ' total are always printed inside the block.
            If grandTotal > 0.0 Then
                strReturn = strReturn & MiniReportFormat.DashedLineRpt() & vbCr
                ' Every label is translated for the MiniReports screen and indented by three
                ' spaces before being passed to MiniReportFormat.
                strReturn = strReturn & MiniReportFormat.CenterLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReports, "REPORT TOTALS"), 40) & vbCr
                strReturn = strReturn & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReports, "ORDER COUNT"), Convert.ToString(orderCount)) & vbCr
                strReturn = strReturn & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReports, "SUBTOTAL"), FormatCurrency(sumSubtotal)) & vbCr
                ' Surcharge, gratuity, delivery charge and discount lines are each printed only
                ' when their amount is positive, so zero or negative values are silently omitted.
                If surcharges > 0.0 Then
                    strReturn = strReturn & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReports, "SURCHARGE"), FormatCurrency(surcharges)) & vbCr
                End If
                If gratuities > 0 Then
                    strReturn = strReturn & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReports, "GRATUITY"), FormatCurrency(gratuities)) & vbCr
                End If
                If deliveryCharges > 0.0 Then
                    strReturn = strReturn & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReports, "DELIVERY CHARGE"), FormatCurrency(deliveryCharges)) & vbCr
                End If
                If discounts > 0.0 Then
                    ' The discount is expected as a positive amount and is shown with a leading
                    ' minus, e.g. 2.5 prints as "-" followed by FormatCurrency(2.5) in the current
                    ' culture's currency format.
                    strReturn = strReturn & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReports, "DISCOUNT"), "-" & FormatCurrency(discounts)) & vbCr
                End If
                strReturn = strReturn & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReports, "TAX"), FormatCurrency(taxTotal)) & vbCr
                strReturn = strReturn & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReports, "REPORT TOTAL"), FormatCurrency(grandTotal)) & vbCr
                strReturn = strReturn & MiniReportFormat.DashedLineRpt() & vbCr
            End If
            strReturn = strReturn & vbCr
            Return strReturn
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
End Class
