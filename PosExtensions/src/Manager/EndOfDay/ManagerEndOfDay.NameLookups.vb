' Reads end-of-day figures and display names straight from the database for the manager's
' end-of-day code. Each function opens its own connection from ConnString(False), runs one query,
' reads the rows and closes everything again. On any exception a function logs the error and
' returns a fallback instead of throwing: 0, an empty string, or a "no end of day" record dated
' ten years back. Names are passed through _translations.TranStr, and FormatItemTypeDescription
' calls FormatItemTypeParentDescription to put the parent category name in front.
Imports System.Data.SqlClient
Imports LormeTia.DataEntities
Imports PosExtensions.Common
Imports System.Threading.Tasks
Imports LormeTia.Enums
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay

    ''' <summary>
    ''' Totals the refund tickets that are not archived (RefundId&gt;0). The query starts with every
    ''' column in the sum, and later steps cut columns out by exact text match, so the column text
    ''' must keep exactly these substrings. Example: Subtotal 10, taxes 1+0+0, Discount 2, Gratuity
    ''' 3 gives 12; without gratuities it gives 9; with vatTax as well it gives 8.
    ''' </summary>
    Private Shared Async Function EndOfDayRefundsTotal(vatTax As Boolean, includeGratuities As Boolean) As Task(Of Double)
        Dim SqlText As String
        Dim SumOfRefunds As Double = 0
        Dim Cn As SqlConnection = Nothing
        Dim Cmd As SqlCommand = Nothing
        Dim rdr As SqlDataReader = Nothing
        Try
            SqlText = String.Empty
            SqlText = "SELECT Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]-[Discount]+[DeliveryCharge]+[SurchargeAmount]+[GratuityAmount]) AS SumOfRefunds "
            SqlText &= "FROM Tickets WHERE (Tickets.Archived=0) AND (Tickets.RefundId>0)"
            If Not includeGratuities Then
                'Gratuity amount is regarded as a separate tip that is in addition
                'To the actual cost of the service.
                SqlText = SqlText.Replace("+[GratuityAmount]", String.Empty)
            End If
            ' With vatTax the three tax columns are dropped from the sum, so only the
            ' subtotal-based amounts remain.
            If vatTax Then
                SqlText = SqlText.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)
            End If
            Cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            Cn.Open()
            Cmd = New SqlCommand(SqlText, Cn)
            rdr = Await Cmd.ExecuteReaderAsync
            ' SUM returns a single row, and 0 is the default passed for the read value; with no
            ' matching tickets the starting value of 0 also stands.
            While Await rdr.ReadAsync
                SumOfRefunds = PosExtensions.Common.DbHelpers.DoubleOrDefault(rdr("SumOfRefunds"), 0)
            End While
            ' These closes repeat the Finally block, which runs on both the success and the error
            ' path, so cleanup happens either way.
            Cmd.Dispose()
            rdr.Close()
            Cn.Close()
            Cn.Dispose()
            Return SumOfRefunds
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "EndOfDayRefundsTotal")
            Return 0
        Finally
            If rdr IsNot Nothing Then rdr.Close()
            If Cmd IsNot Nothing Then Cmd.Dispose()
            If Cn IsNot Nothing Then Cn.Dispose()
        End Try
    End Function

    Private Shared Async Function DiscountNameFromId(discountId As Integer) As Task(Of String)
        Dim sqltext As String
        Dim Discount As String = String.Empty
        Dim Cn As SqlConnection = Nothing
        Dim Cmd As SqlCommand = Nothing
        Dim rdr As SqlDataReader = Nothing
        Try
            ' These two ids return the fixed "ONE-TIME" label without querying the Discounts
            ' table.
            If (discountId = 88888 Or discountId = 99999) Then
                Return "ONE-TIME"
            End If
            sqltext = "Select DiscountName From Discounts Where DiscountId = " & discountId
            Cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            Cn.Open()
            Cmd = New SqlCommand(sqltext, Cn)
            rdr = Await Cmd.ExecuteReaderAsync
            While Await rdr.ReadAsync
                Dim rdrValue As Object = rdr("DiscountName")
                Dim defaultString As String = Await _translations.TranStr(eScreenID.diGeneral, "MISC")
                ' A missing name falls back to the translated "MISC"; if several rows matched, the
                ' last one read wins. With no row, Discount stays empty.
                Discount = DbHelpers.StringOrDefault(rdrValue, defaultString)
            End While
            Cmd.Dispose()
            rdr.Close()
            Cn.Close()
            Cn.Dispose()
            ' Trims the name to at most 15 characters; a 20-character name keeps its first 15, and
            ' shorter names pass through unchanged.
            Return Left(Discount, 15)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DiscountNameFromId")
            Return String.Empty
        Finally
            If rdr IsNot Nothing Then rdr.Close()
            If Cmd IsNot Nothing Then Cmd.Dispose()
            If Cn IsNot Nothing Then Cn.Dispose()
        End Try
    End Function
    Private Shared Async Function FormatItemTypeDescription(itemType As Integer) As Task(Of String)
        Dim sqltext As String
        Dim Cn As SqlConnection = Nothing
        Dim Cmd As SqlCommand = Nothing
        Dim rdr As SqlDataReader = Nothing
        Dim ReportLine As String = String.Empty
        Dim ParentCategoryTypeName As String
        Try
            sqltext = "Select * From ItemTypes Where ItemTypeId = " & itemType
            Cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            Cn.Open()
            Cmd = New SqlCommand(sqltext, Cn)
            rdr = Await Cmd.ExecuteReaderAsync
            While Await rdr.ReadAsync
                ' A non-zero parent category id puts the parent's description and a space before
                ' the translated item type name.
                If Convert.ToInt32(rdr("ItemTypeParentCategoryId")) <> 0 Then
                    ParentCategoryTypeName = Await FormatItemTypeParentDescription(Convert.ToInt32(rdr("ItemTypeParentCategoryId")))
                    ReportLine = ParentCategoryTypeName & " " & Await _translations.TranStr(eScreenID.diGeneral, Convert.ToString(rdr("ItemTypeDescription")))
                Else
                    ReportLine = Await _translations.TranStr(eScreenID.diGeneral, Convert.ToString(rdr("ItemTypeDescription")))
                End If
            End While
            Cmd.Dispose()
            rdr.Close()
            Cn.Close()
            Cn.Dispose()
            ' Only an exact match with the translated "Retail" is renamed. A line that has a
            ' parent prefix never matches here.
            If ReportLine = Await _translations.TranStr(eScreenID.diGeneral, "Retail") Then
                ReportLine = Await _translations.TranStr(eScreenID.diGeneral, "RETAIL (SCANNED)")
            End If
            Return ReportLine
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "FormatItemTypeDescription")
            Return String.Empty
        Finally
            If rdr IsNot Nothing Then rdr.Close()
            If Cmd IsNot Nothing Then Cmd.Dispose()
            If Cn IsNot Nothing Then Cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the newest BusinessDayLog entry, or a record flagged as not existing when there is
    ''' none or the query fails.
    ''' </summary>
    Public Shared Async Function GetLastEndOfDay() As Task(Of LastEndOfDayInfo)
        Dim dtEndOfDay As LastEndOfDayInfo = Nothing
        Dim Cn As SqlConnection = Nothing
        Dim Cmd As SqlCommand = Nothing
        Dim rdr As SqlDataReader = Nothing
        Try
            Dim sqltext As String = String.Empty
            ' These defaults stand when the log table is empty: the date is ten years ago and
            ' LastEndOfDayExists is False.
            dtEndOfDay = New LastEndOfDayInfo
            dtEndOfDay.LastEndOfDayDate = Now.AddYears(-10)
            dtEndOfDay.LastEndOfDayExists = False

            ' "Newest" means the highest LogId, not the latest TimeDateStamp.
            sqltext = "Select Top 1 TimeDateStamp From BusinessDayLog Order By LogId Desc "
            Cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            Cn.Open()
            Cmd = New SqlCommand(sqltext, Cn)
            rdr = Await Cmd.ExecuteReaderAsync
            If rdr.HasRows Then
                While Await rdr.ReadAsync
                    dtEndOfDay.LastEndOfDayDate = rdr("TimeDateStamp")
                    dtEndOfDay.LastEndOfDayExists = True
                End While
            End If

            Cmd.Dispose()
            rdr.Close()
            Cn.Close()
            Cn.Dispose()

        Catch ex As Exception
            ' A fresh default record is returned, so callers never receive Nothing even after an
            ' error.
            ErrorLog.WriteErrorLog(ex, "GetLastEndOfDay")
            dtEndOfDay = New LastEndOfDayInfo
            dtEndOfDay.LastEndOfDayDate = Now.AddYears(-10)
            dtEndOfDay.LastEndOfDayExists = False
            Return dtEndOfDay
        Finally
            If rdr IsNot Nothing Then rdr.Close()
            If Cmd IsNot Nothing Then Cmd.Dispose()
            If Cn IsNot Nothing Then Cn.Dispose()
        End Try
        Return dtEndOfDay
    End Function
End Class
End Namespace
