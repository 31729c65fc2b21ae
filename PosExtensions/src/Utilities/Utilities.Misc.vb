' Shared helpers for the point-of-sale layer: reading settings from the registry, from
' Xamarin.Essentials Preferences and from the location settings tables; looking up users and
' tickets; rounding order totals; and deciding whether an order is settled. The typed setting
' getters use AppDBContext LINQ queries, while most other database helpers open their own
' SqlConnection from ConnectionString.ConnString(False) and read rows with a SqlDataReader.
' SetOrderStatus builds on SettleScreen.OrderTransactionsTotal and OrderHasTransactions, and
' RoundOrderTotal calls GetBool while its own reader is still open. Most methods log exceptions
' through ErrorLog and return a fallback value, so callers usually get defaults rather than
' exceptions.
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports PosExtensions.Common
Imports SettingsHelpers
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports Xamarin.Essentials
Namespace Utilities
    Partial Public Class MiscUtilities

        ''' <summary>
        ''' True when a debugger is attached or the registry value Database\IsDevelopmentMachine
        ''' equals "devstation". Or evaluates both sides, so the registry is read even when a
        ''' debugger is attached.
        ''' </summary>
        Public Shared Function IsDevelopmentMachine() As Boolean
            Try
                Return Debugger.IsAttached Or RegistryHelpers.RegRead("Database", "IsDevelopmentMachine") = "devstation"
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "IsDevelopmentMachine")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Under a debugger this returns a fixed build folder; otherwise it returns the folder
        ''' holding the executing assembly. It returns an empty string if either lookup throws.
        ''' </summary>
        Public Shared Function AppPath() As String
            Try
                Return If(Debugger.IsAttached, "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\WelsanexPos9\bin\Debug", Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location))
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "AppPath")
                Return String.Empty
            End Try
        End Function
        ''' <summary>
        ''' Either caller-id device with Enabled set to "1" in its registry key turns the feature
        ''' on. Any other value, including an empty or missing one, counts as disabled.
        ''' </summary>
        Public Shared Function CallerIdEnabled() As Boolean
            Try
                Dim boxEnabled As String = String.Empty
                Dim modemEnabled As String = String.Empty

                boxEnabled = RegistryHelpers.RegRead("Peripherals\CallerIdBox", "Enabled")
                modemEnabled = RegistryHelpers.RegRead("Peripherals\CallerIdModem", "Enabled")

                If boxEnabled = "1" Or modemEnabled = "1" Then Return True

                Return False
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "CallerIdEnabled")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Replaces every single quote and every # with a backtick. A Nothing input throws inside
        ''' the Try, which is logged, and Nothing is returned.
        ''' </summary>
        Public Shared Function CleanSpecialChars(tmpStr As String) As String
            Try
                Dim TempStr As String = String.Empty
                Return tmpStr.Replace("'", "`").Replace("#", "`")
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "CleanSpecialChars")
                Return tmpStr
            End Try
        End Function
        ''' <summary>
        ''' Only the exact registry text "1" enables customer receipt extensions.
        ''' </summary>
        Public Shared Function CustomerReceiptExtensionsEnabled() As Boolean
            Try
                Return RegistryHelpers.RegRead("Peripherals\ReceiptPrinter", "CustomerReceiptExtensions") = "1"
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "CustomerReceiptExtensionsEnabled")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Reads BooleanSettings by key. DefaultIfEmpty supplies defaultValue when no row matches;
        ''' with duplicate keys, the first row the database returns wins. If the query throws, the
        ''' result is False, not defaultValue.
        ''' </summary>
        Public Shared Async Function GetBool(settingKey As String, Optional defaultValue As Boolean = False) As Task(Of Boolean)
            Try
                Using db = New AppDBContext()
                    Return Await db.BooleanSettings.Where(Function(x) x.SettingKey = settingKey).Select(Function(x) x.SettingValue).DefaultIfEmpty(defaultValue).FirstOrDefaultAsync()
                End Using
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "GetBool")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Setting starts as Now, so a missing key returns the current time after writing a debug
        ''' log line. When several rows match, the loop keeps the last value. Any error also yields
        ''' Now.
        ''' </summary>
        Public Shared Async Function GetTimeSetting(settingKey As String) As Task(Of Date)
            Try
                Dim DBcn As SqlConnection
                Dim DBcm As SqlCommand
                Dim DBdr As SqlDataReader
                Dim Sql As String
                Dim Setting As Date

                Sql = "Select SettingValue From LocationSettingsTime Where SettingKey = @SettingKey"

                DBcn = New SqlConnection(ConnectionString.ConnString(False))
                Setting = Now()

                Using (DBcn)
                    DBcn.Open()
                    DBcm = New SqlCommand(Sql, DBcn)
                    DBcm.Parameters.AddWithValue("@SettingKey", If(settingKey, String.Empty))
                    DBdr = Await DBcm.ExecuteReaderAsync()

                    If Not DBdr.HasRows Then
                        Call ErrorLog.WriteDebugLog("DatabaseRoutines.GetTimeSetting Setting Missing: " & settingKey)
                    End If

                    While DBdr.Read()
                        ' CDate on a DBNull value throws, which lands in the Catch and returns
                        ' Now.
                        Setting = CDate(DBdr(0))
                    End While

                    DBdr.Close() : DBcm.Dispose()
                    DBcn.Close() : DBcn.Dispose()
                End Using

                Return Setting

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "GetTimeSetting")
                Return Now()
            End Try
        End Function
        ''' <summary>
        ''' Returns the SettingId stored for the key in LocationSettingsBoolean. It returns 0 when
        ''' no row exists or on error, and the last matching row wins. SettingValue is selected but
        ''' not read.
        ''' </summary>
        Public Shared Async Function GetBooleanId(settingKey As String) As Task(Of Integer)
            Try
                Dim Sql As String = String.Empty
                Dim cmd As SqlCommand
                Dim RS As SqlDataReader
                Dim DBcn As SqlConnection
                Dim Id As Integer = 0

                Sql = "Select SettingId, SettingValue From LocationSettingsBoolean Where SettingKey = @SettingKey"

                DBcn = New SqlConnection(ConnectionString.ConnString(False))

                DBcn.Open()
                cmd = New SqlCommand(Sql, DBcn)
                cmd.Parameters.AddWithValue("@SettingKey", If(settingKey, String.Empty))
                RS = Await cmd.ExecuteReaderAsync()

                While (Await RS.ReadAsync())
                    ' The id is converted with DbHelpers.IntOrDefault using 0 as the default.
                    Id = DbHelpers.IntOrDefault(RS.Item("SettingId"), 0)
                End While

                cmd.Dispose()
                RS.Close()
                DBcn.Close() : DBcn.Dispose()

                Return Id

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "GetBooleanId")
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' Same pattern as GetBool, against NumericSettings. On exception it returns 0.0 without
        ''' logging.
        ''' </summary>
        Public Shared Async Function GetNumeric(settingKey As String, Optional defaultValue As Double = 0.0) As Task(Of Double)
            Try
                Using db = New AppDBContext()
                    Return Await db.NumericSettings.Where(Function(x) x.SettingKey = settingKey).Select(Function(x) x.SettingValue).DefaultIfEmpty(defaultValue).FirstOrDefaultAsync()
                End Using
            Catch ex As Exception
                Return 0.0
            End Try
        End Function
        ''' <summary>
        ''' Same lookup as GetBooleanId, run against LocationSettingsNumeric.
        ''' </summary>
        Public Shared Async Function GetNumericId(settingKey As String) As Task(Of Integer)
            Try
                Dim Sql As String = String.Empty
                Dim cmd As SqlCommand
                Dim RS As SqlDataReader
                Dim DBcn As SqlConnection
                Dim Id As Integer = 0

                Sql = "Select SettingId, SettingValue From LocationSettingsNumeric Where SettingKey = @SettingKey"

                DBcn = New SqlConnection(ConnectionString.ConnString(False))

                DBcn.Open()
                cmd = New SqlCommand(Sql, DBcn)
                cmd.Parameters.AddWithValue("@SettingKey", If(settingKey, String.Empty))
                RS = Await cmd.ExecuteReaderAsync()

                While (Await RS.ReadAsync())
                    Id = DbHelpers.IntOrDefault(RS.Item("SettingId"), 0)
                End While

                cmd.Dispose()
                RS.Close()
                DBcn.Close() : DBcn.Dispose()

                Return Id

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "GetNumericId")
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' Parses the Preferences value "TabletId", with "51" as the default text. A stored value
        ''' that CInt cannot parse throws, and the method then returns 1.
        ''' </summary>
        Public Shared Function GetPosStationId() As Integer
            Try
                Return CInt(Preferences.Get("TabletId", "51"))
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "GetPosStationId")
                Return 1
            End Try
        End Function
        Public Shared Function GetHttpClientInfiniteTimeout() As Boolean
            Try
                Return False
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "GetHttpClientInfiniteTimeout")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Stores the flag as "1" or "0" under the registry key GeneralSettings\Version9.
        ''' </summary>
        Public Shared Sub SetHttpClientInfiniteTimeout(isEnabled As Boolean)
            Try
                RegistryHelpers.RegWrite("GeneralSettings\Version9", "HttpClientInfiniteTimeout", If(isEnabled, "1", "0"))
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "SetHttpClientInfiniteTimeout")
            End Try
        End Sub
        ''' <summary>
        ''' Writes the id as text to the registry value GeneralSettings\Version9\StationId.
        ''' </summary>
        Public Shared Sub SetPosStationId(stationId As Integer)
            Try
                RegistryHelpers.RegWrite("GeneralSettings\Version9", "StationId", CStr(stationId))
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "SetPosStationId")
            End Try
        End Sub
        ''' <summary>
        ''' Same pattern as GetBool, against StringSettings. On exception it returns an empty string
        ''' without logging.
        ''' </summary>
        Public Shared Async Function GetString(settingKey As String, Optional defaultValue As String = "") As Task(Of String)
            Try
                Using db = New AppDBContext()
                    Return Await db.StringSettings.Where(Function(x) x.SettingKey = settingKey).Select(Function(x) x.SettingValue).DefaultIfEmpty(defaultValue).FirstOrDefaultAsync()
                End Using
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function
        ''' <summary>
        ''' Same lookup as GetBooleanId, run against LocationSettingsStrings.
        ''' </summary>
        Public Shared Async Function GetStringId(settingKey As String) As Task(Of Integer)
            Try
                Dim Sql As String = String.Empty
                Dim cmd As SqlCommand
                Dim RS As SqlDataReader
                Dim DBcn As SqlConnection
                Dim Id As Integer = 0

                Sql = "Select SettingId, SettingValue From LocationSettingsStrings Where SettingKey = @SettingKey"

                DBcn = New SqlConnection(ConnectionString.ConnString(False))

                DBcn.Open()
                cmd = New SqlCommand(Sql, DBcn)
                cmd.Parameters.AddWithValue("@SettingKey", If(settingKey, String.Empty))
                RS = Await cmd.ExecuteReaderAsync()

                While (Await RS.ReadAsync())
                    Id = DbHelpers.IntOrDefault(RS.Item("SettingId"), 0)
                End While

                cmd.Dispose()
                RS.Close()
                DBcn.Close() : DBcn.Dispose()

                Return Id

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "GetStringId")
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' Parses the Preferences value "TabletId", with "51" as the default text. If the stored
        ''' value cannot be parsed, it is overwritten with "51" so later calls parse, and 51 is
        ''' returned.
        ''' </summary>
        Public Shared Function GetTabletId() As Integer
            Try
                Return CInt(Preferences.Get("TabletId", "51"))
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "GetTabletId")
                Preferences.Set("TabletId", "51")
                Return 51
            End Try
        End Function
        ''' <summary>
        ''' Writes the id as text to the registry value GeneralSettings\Version9\TabletId.
        ''' </summary>
        Public Shared Sub SetTabletId(tabletId As Integer)
            Try
                RegistryHelpers.RegWrite("GeneralSettings\Version9", "TabletId", CStr(tabletId))
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "SetTabletId")
            End Try
        End Sub
        ''' <summary>
        ''' Remaps a 12-character prep-printer flag string, where position n stands for printer n,
        ''' through per-tablet Preferences overrides. For each position holding "1" whose mapped
        ''' printer differs, the mapped position is set to "1" and the original position to "0". For
        ''' example, "100000000000" with PREPPRINTER1 set to 3 becomes "001000000000". Positions are
        ''' visited in ascending order, so a flag moved to a higher position is visited again and
        ''' can move further if that position has its own mapping.
        ''' </summary>
        Private Shared Function PrepPrinterStringToMap(prepPrinterString As String) As String
            Try
                Dim TempStr As String = prepPrinterString

                ' With overrides off, the string is returned unchanged.
                If GetTabletPrepPrintersAllowOverride() Then
                    For idx As Integer = 1 To 12
                        ' Mid is 1-based and returns an empty string past the end, so a shorter
                        ' string simply skips its missing positions.
                        If Mid(TempStr, idx, 1) = "1" AndAlso GetTabletPrepPrinterMap(idx) <> idx Then
                            TempStr = ChangePrepPrinter(TempStr, "1"c, GetTabletPrepPrinterMap(idx))
                            TempStr = ChangePrepPrinter(TempStr, "0"c, idx)
                        End If
                    Next
                End If

                Return TempStr
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "PrepPrinterStringToMap")
                Return prepPrinterString
            End Try
        End Function
        ''' <summary>
        ''' Replaces the character at 1-based position idx. An idx of 0 or past the end makes the
        ''' StringBuilder indexer throw, which is logged, and the input comes back unchanged.
        ''' </summary>
        Private Shared Function ChangePrepPrinter(prepPrinterString As String, replaceWith As Char, idx As Integer) As String
            Try
                Dim sb As New StringBuilder(prepPrinterString)
                sb(idx - 1) = replaceWith
                Return sb.ToString()
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "ChangePrepPrinter")
                Return prepPrinterString
            End Try
        End Function
        ''' <summary>
        ''' Reads the Preferences key "PREPPRINTER" followed by the id, for example "PREPPRINTER4".
        ''' An unset key maps a printer to itself, and a value CInt cannot parse also falls back to
        ''' the same id.
        ''' </summary>
        Public Shared Function GetTabletPrepPrinterMap(prepPrinterId As Integer) As Integer
            Try
                Return CInt(Preferences.Get("PREPPRINTER" & prepPrinterId, CStr(prepPrinterId)))
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "GetTabletPrepPrinterMap")
                Return prepPrinterId
            End Try
        End Function
        ''' <summary>
        ''' Only the stored text "1" enables overrides; the default is "0".
        ''' </summary>
        Public Shared Function GetTabletPrepPrintersAllowOverride() As Boolean
            Try
                Return Preferences.Get("PrepPrintersAllowOverride", "0") = "1"
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "GetTabletPrepPrintersAllowOverride")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Returns the id as text, with "1" as the default. On error it also resets the stored
        ''' preference to "1".
        ''' </summary>
        Public Shared Function GetTabletReceiptPrinterId() As String
            Try
                Return Preferences.Get("TabletReceiptPrinterId", "1")
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "GetTabletReceiptPrinterId")
                Preferences.Set("TabletReceiptPrinterId", "1")
                Return "1"
            End Try
        End Function
        ''' <summary>
        ''' Looks for a case-sensitive match among the System.Drawing.KnownColor member names, so
        ''' "Red" is True but "red" is False.
        ''' </summary>
        Public Shared Function IsColorNotAsync(TextName As String) As Boolean
            Try
                If [Enum].GetNames(GetType(KnownColor)).Contains(TextName) Then Return True
                Return False
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "IsColorNotAsync")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Performs the same check as IsColorNotAsync.
        ''' </summary>
        Public Shared Function IsColor(TextName As String) As Boolean
            Try
                If [Enum].GetNames(GetType(KnownColor)).Contains(TextName) Then Return True
                Return False
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "IsColor")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Practice mode is on only when the registry value GeneralSettings\PracticeMode is "1".
        ''' </summary>
        Public Shared Function IsPracticeModeEnabled() As Boolean
            Try
                Return RegistryHelpers.RegRead("GeneralSettings", "PracticeMode") = "1"
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "IsPracticeModeEnabled")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Builds a five-character 0/1 string, one digit per flag, in parameter order. CInt(True)
        ''' is -1 in Visual Basic, so Math.Abs turns it into 1. For example, (True, False, True,
        ''' False, False) gives "10100".
        ''' </summary>
        Public Shared Function LabelPrinterBinaryString(Label1 As Boolean, Label2 As Boolean, Label3 As Boolean, Label4 As Boolean, Label5 As Boolean) As String
            Try
                Return Math.Abs(CInt(Label1)) & Math.Abs(CInt(Label2)) & Math.Abs(CInt(Label3)) & Math.Abs(CInt(Label4)) & Math.Abs(CInt(Label5))
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "LabelPrinterBinaryString")
                Return "00000"
            End Try
        End Function
        Public Shared Function LCDDisplayEnabled() As Boolean
            Try
                Return False
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "LCDDisplayEnabled")
                Return False
            End Try
        End Function
        Public Shared Function ListNamedColors() As List(Of String)
            Try
                Dim colors As New List(Of String)
                Return colors
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "ListNamedColors")
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Inserts one EmployeeActionsLog row with the enum's integer value as ActionId, orderId as
        ''' TicketId, and the server clock from GetDate() as the stamp. It returns True once
        ''' mAdo.SqlExecuteAsync completes and False if it throws.
        ''' </summary>
        Public Shared Async Function LogUserAction(userId As Integer, orderId As Integer, userAction As eUserAction, posStationId As Integer) As Task(Of Boolean)
            Try
                Dim sql As String = "Insert Into EmployeeActionsLog (ActionId, TicketId, UserId, PosStationId, TimeDateStamp)"
                sql &= "Values (" & CInt(userAction) & ", " & orderId & ", " & userId & ", " & posStationId & ", GetDate())"
                Await mAdo.SqlExecuteAsync(sql)
                Return True
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "LogUserAction")
                Return False
            End Try
        End Function
        Public Shared Function NamedColorsCommaDelimitedList() As String
            Try
                Dim TempStr As String = String.Empty
                Dim colors As New List(Of String)
                Return TempStr
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "NamedColorsCommaDelimitedList")
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' True when a non-void Transactions row for the ticket yields a TicketId above 0 through
        ''' IntOrDefault. Reading stops at the first such row. An error counts as no transactions.
        ''' </summary>
        Public Shared Async Function OrderHasTransactions(orderId As Integer) As Task(Of Boolean)
            Try
                Dim cmd As SqlCommand
                Dim RS As SqlDataReader
                Dim DBcn As SqlConnection
                Dim Sql As String
                Dim HasTransactions As Boolean = False

                Sql = "Select TicketId From Transactions Where Void = 0 And TicketId = " & orderId.ToString

                DBcn = New SqlConnection(ConnectionString.ConnString(False))

                DBcn.Open()

                cmd = New SqlCommand(Sql, DBcn)
                RS = Await cmd.ExecuteReaderAsync()

                While (Await RS.ReadAsync())
                    If DbHelpers.IntOrDefault(RS.Item("TicketId"), 0) > 0 Then
                        HasTransactions = True : Exit While
                    End If
                End While

                cmd.Dispose()
                RS.Close()
                DBcn.Close() : DBcn.Dispose()

                Return HasTransactions

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "OrderHasTransactions")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' OrderTypeId is held as text and converted back to Integer on return. A missing ticket
        ''' gives 0, and if several rows match the last one wins.
        ''' </summary>
        Public Shared Async Function OrderTypeIdFromOrderId(orderId As Integer) As Task(Of Integer)
            Try
                Dim Sql As String = String.Empty
                Dim cmd As SqlCommand
                Dim RS As SqlDataReader
                Dim DBcn As SqlConnection
                Dim OrderTypeId As String = 0

                Sql = "Select OrderTypeId From Tickets Where TicketId = " & orderId

                DBcn = New SqlConnection(ConnectionString.ConnString(False))

                DBcn.Open()
                cmd = New SqlCommand(Sql, DBcn)
                RS = Await cmd.ExecuteReaderAsync()

                While (Await RS.ReadAsync())
                    OrderTypeId = RS.Item("OrderTypeId")
                End While

                cmd.Dispose()
                RS.Close()
                DBcn.Close() : DBcn.Dispose()

                Return OrderTypeId

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "OrderTypeIdFromOrderId")
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' Packs the twelve flags into a 0/1 string the same way LabelPrinterBinaryString does,
        ''' then passes it through PrepPrinterStringToMap so tablet overrides apply. For example,
        ''' only prep1 and prep12 set gives "100000000001" before remapping.
        ''' </summary>
        Public Shared Function PrepPrinterBinaryString(prep1 As Boolean, prep2 As Boolean, prep3 As Boolean, prep4 As Boolean, prep5 As Boolean, prep6 As Boolean, prep7 As Boolean, prep8 As Boolean, prep9 As Boolean, prep10 As Boolean, prep11 As Boolean, prep12 As Boolean) As String
            Try
                Return PrepPrinterStringToMap(Math.Abs(CInt(prep1)) & Math.Abs(CInt(prep2)) & Math.Abs(CInt(prep3)) & Math.Abs(CInt(prep4)) & Math.Abs(CInt(prep5)) & Math.Abs(CInt(prep6)) & Math.Abs(CInt(prep7)) & Math.Abs(CInt(prep8)) & Math.Abs(CInt(prep9)) & Math.Abs(CInt(prep10)) & Math.Abs(CInt(prep11)) & Math.Abs(CInt(prep12)))
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "PrepPrinterBinaryString")
                Return "000000000000"
            End Try
        End Function
        ''' <summary>
        ''' Rounds an order's grand total to the rounding step and pushes the whole difference into
        ''' Tickets.Subtotal. For example: subtotal 10.00, tax 0.83, other charges 0, factor 5. Then
        ''' 10.83 × 20 = 216.6 rounds to 217, giving a total of 10.85. The adjusted subtotal is
        ''' 10.85 − 0.83 = 10.02; it differs from 10.00, so it is written back and returned.
        ''' </summary>
        Public Shared Async Function RoundOrderTotal(orderId As Integer, roundFactor As Double) As Task(Of Double)
            Try
                Dim DBcn As SqlConnection
                Dim DBcm As SqlCommand
                Dim DBdr As SqlDataReader
                Dim Sql As String = String.Empty
                Dim Subtotal As Double
                Dim Tax As Double, Gratuity As Double, Surcharge As Double, Delivery As Double, Discount As Double
                Dim vatTax As Boolean, Total As Double, AdjustedSubtotal As Double

                Surcharge = 0.0 : Delivery = 0.0 : Discount = 0.0

                Sql = "Select Subtotal, Discount, GratuityAmount, DeliveryCharge, SurchargeAmount, Tax1, Tax2, Tax3 From Tickets Where TicketId = " & orderId.ToString

                DBcn = New SqlConnection(ConnectionString.ConnString(False))

                DBcn.Open()
                DBcm = New SqlCommand(Sql, DBcn)
                DBdr = Await DBcm.ExecuteReaderAsync()

                ' The query filters on TicketId, so each amount holds the last row read. With no
                ' row, every amount stays 0.
                While (Await DBdr.ReadAsync())
                    Subtotal = CDbl(DBdr.Item("Subtotal"))

                    ' GetBool opens its own context while this reader is still open. With VatTax
                    ' on, tax is left out of the total.
                    vatTax = Await GetBool("VatTax", False)
                    If Not vatTax Then
                        Tax = CDbl(DBdr.Item("Tax1") + DBdr.Item("Tax2") + DBdr.Item("Tax3"))
                    Else
                        Tax = 0.0
                    End If

                    Gratuity = DBdr.Item("GratuityAmount")
                    Surcharge = DBdr.Item("SurchargeAmount")
                    Delivery = DBdr.Item("DeliveryCharge")
                    Discount = DBdr.Item("Discount")
                End While

                DBcm.Dispose() : DBdr.Close()
                DBcn.Close() : DBcn.Dispose()

                ' Each amount is rounded to two decimals by formatting it as text and parsing it
                ' back in the current culture.
                Subtotal = CDbl(Subtotal.ToString("#0.00"))
                Tax = CDbl(Tax.ToString("#0.00"))
                Gratuity = CDbl(Gratuity.ToString("#0.00"))
                Surcharge = CDbl(Surcharge.ToString("#0.00"))
                Delivery = CDbl(Delivery.ToString("#0.00"))
                Discount = CDbl(Discount.ToString("#0.00"))

                ' A factor of 0 or less skips rounding and returns the sum without Tax, writing
                ' nothing. Otherwise the factor becomes steps per unit: 5 becomes 20, so totals
                ' round to the nearest 0.05. Math.Round without a mode rounds a half step to the
                ' even neighbour.
                If (roundFactor <= 0) Then Return Subtotal + Gratuity + Surcharge + Delivery - Discount Else roundFactor = CInt(100 / roundFactor)
                Total = CDbl((Math.Round(roundFactor * (Subtotal + Tax + Gratuity + Surcharge + Delivery - Discount), 0) / roundFactor).ToString("#0.00"))

                ' Tax, gratuity, surcharge, delivery and discount keep their stored values, so
                ' only the subtotal absorbs the rounding.
                AdjustedSubtotal = Total - Tax - Gratuity - Surcharge - Delivery + Discount

                If AdjustedSubtotal = Subtotal Then Return AdjustedSubtotal

                ' Str always writes a period as the decimal separator, so the SQL literal does not
                ' depend on the culture.
                Sql = "Update Tickets Set Subtotal=" & Str(AdjustedSubtotal) & " Where TicketId=" & orderId.ToString
                Await mAdo.SqlExecuteAsync(Sql)

                Return AdjustedSubtotal

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "RoundOrderTotal")
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' Rounds an already computed total using the same CInt(100 / RoundFactor) scaling as
        ''' RoundOrderTotal, without touching the database. For example, 12.37 with factor 5 gives
        ''' 247.4, which rounds to 247 and comes back as 12.35. A factor of 0 or less only rounds
        ''' the total to cents.
        ''' </summary>
        Public Shared Function RoundOrderTotalbyAmount(OrderTotal As Double, RoundFactor As Double) As Double
            Try
                Dim Sql As String = String.Empty
                Dim Gratuity As Double, Surcharge As Double
                Dim Total As Double = CDbl(OrderTotal.ToString("#0.00"))

                If RoundFactor <= 0 Then Return Total

                Gratuity = CDbl(Gratuity.ToString("#0.00"))
                Surcharge = CDbl(Surcharge.ToString("#0.00"))

                RoundFactor = CInt(100 / RoundFactor)
                Return CDbl((Math.Round(RoundFactor * (Total + Gratuity + Surcharge), 0) / RoundFactor).ToString("#0.00")) - Gratuity - Surcharge
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "RoundOrderTotalbyAmount")
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' Decides whether an order is settled and writes the result to Tickets. The order counts
        ''' as paid when Total minus the payments from SettleScreen.OrderTransactionsTotal, both
        ''' rounded to cents, is at most 0.01; a total of 20.00 with payments of 19.99 is settled.
        ''' Under pre-auth/capture processing, a bar tab with a pre-auth but no post-auth is kept
        ''' open. Unless autoSettleOrdersWithNoTransactions is set, an order with no non-void
        ''' transactions is kept open. It returns True only when the order ends up settled.
        ''' </summary>
        Public Shared Async Function SetOrderStatus(order As Ticket, autoSettleFractionalBalance As Boolean, autoSettleOrdersWithNoTransactions As Boolean) As Task(Of Boolean)
            Try
                Dim statusCode As Integer = 0
                Dim sql As String = String.Empty
                Dim payments As Double = 0.0
                Dim hasPreAuths As Boolean = False
                Dim hasPostAuths As Boolean
                Dim hasPreAuthsOK As Boolean = False

                payments = Await SettleScreen.OrderTransactionsTotal(order.OrderId)

                ' Total.Value throws when Total is Nothing; the Catch then returns False and the
                ' ticket is not updated.
                If CDbl((CDbl(order.Total.Value.ToString("#0.00")) - CDbl(payments.ToString("#0.00"))).ToString("#0.00")) <= 0.01 Then statusCode = 1 Else statusCode = 0

                If CreditCardHelpers.CCProcessingMethod = CreditCardHelpers.CCTransMethod.PreAuthCapture Then
                    If order.BarTabId > 0 Then
                        hasPostAuths = Await OrderEntry.BarTabPostAuthExists(order.BarTabId)
                        hasPreAuths = Await OrderEntry.BarTabPreAuthExists(order.BarTabId)
                        hasPreAuthsOK = hasPreAuths AndAlso Not hasPostAuths
                        If hasPreAuthsOK Then statusCode = 0
                    End If
                End If

                '===============================================================================================================
                ' Added 7/18/11
                If Not order.Split > 1 Then
                Else
                    ' When Split is Nothing, Split > 1 is Nothing and Not keeps it Nothing, which
                    ' If treats as False, so such orders reach this branch and the IsNot Nothing
                    ' test keeps them out. For a real split order, a balance within 0.01 sets the
                    ' status back to settled even after the bar tab check cleared it.
                    If autoSettleFractionalBalance AndAlso order.Split IsNot Nothing Then
                        If CDbl((CDbl(order.Total.Value.ToString("#0.00")) - CDbl(payments.ToString("#0.00"))).ToString("#0.00")) <= 0.01 Then
                            statusCode = 1
                        End If
                    End If
                End If

                ' This runs last, so no transactions overrides every earlier decision.
                If Not autoSettleOrdersWithNoTransactions Then
                    If Not Await OrderHasTransactions(order.OrderId.GetValueOrDefault()) Then statusCode = 0
                End If

                ' The write also sets IsSynced to 0 along with the settled flag.
                sql = "Update Tickets Set IsSynced = 0, Settled = " & statusCode & " Where TicketId = " & order.OrderId
                Await mAdo.SqlExecuteAsync(sql)

                ' Remove Takeout status code
                If statusCode = 0 Then
                    ' An order left open also has Archived cleared.
                    Await mAdo.SqlExecuteAsync("Update Tickets Set Archived=0 Where TicketId = " & order.OrderId)
                End If

                Return statusCode = 1

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "SetOrderStatus")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Makes the same decision as the other overload, with these differences: it uses the
        ''' supplied total instead of order.Total, treats any Split above 0 as split, reads the
        ''' payments again before the split check, leaves IsSynced alone, and returns no result.
        ''' </summary>
        Public Shared Async Function SetOrderStatus(order As Ticket, total As Double, autoSettleFractionalBalance As Boolean, autoSettleOrdersWithNoTransactions As Boolean) As Task
            Try
                Dim statusCode As Integer = 0
                Dim sql As String = String.Empty
                Dim payments As Double = 0.0
                Dim hasPreAuths As Boolean = False
                Dim hasPostAuths As Boolean
                Dim hasPreAuthsOK As Boolean

                payments = Await SettleScreen.OrderTransactionsTotal(order.OrderId.GetValueOrDefault())

                ' Unlike the other overload, the difference itself is not rounded again before it
                ' is compared with 0.01.
                If CDbl(total.ToString("#0.00")) - CDbl(payments.ToString("#0.00")) <= 0.01 Then statusCode = 1 Else statusCode = 0

                If CreditCardHelpers.CCProcessingMethod = CreditCardHelpers.CCTransMethod.PreAuthCapture AndAlso order.BarTabId > 0 Then
                    hasPostAuths = Await OrderEntry.BarTabPostAuthExists(order.BarTabId)
                    hasPreAuths = Await OrderEntry.BarTabPreAuthExists(order.BarTabId)
                    hasPreAuthsOK = hasPreAuths And Not hasPostAuths
                    If hasPreAuthsOK Then statusCode = 0
                End If

                '===============================================================================================================
                ' Added 7/18/11
                If Not order.Split > 0 Then
                Else
                    If autoSettleFractionalBalance = True AndAlso order.Split IsNot Nothing Then
                        payments = Await SettleScreen.OrderTransactionsTotal(order.OrderId.GetValueOrDefault())
                        If CDbl(total.ToString("#0.00")) - CDbl(payments.ToString("#0.00")) <= 0.01 Then
                            statusCode = 1
                        End If
                    End If
                End If

                ' The transaction lookup runs even when autoSettleOrdersWithNoTransactions is set,
                ' but it can only clear the status when that flag is off.
                Dim hasTransactions As Boolean = Await OrderHasTransactions(order.OrderId.GetValueOrDefault())
                If Not autoSettleOrdersWithNoTransactions AndAlso Not hasTransactions Then statusCode = 0

                sql = "UPDATE Tickets Set Tickets.Settled = " & statusCode & " Where Tickets.TicketId = " & order.OrderId
                Await mAdo.SqlExecuteAsync(sql)

                ' Remove Takeout status code
                If statusCode = 0 Then
                    Await mAdo.SqlExecuteAsync("Update Tickets Set Archived=0 Where TicketId = " & order.OrderId.GetValueOrDefault())
                End If

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "SetOrderStatus")
            End Try
        End Function
        ''' <summary>
        ''' Returns the SqlScripts folder under the roaming ApplicationData folder, creating it if
        ''' missing. The trailing backslash is removed only for the existence check and the
        ''' creation; the returned path keeps it. Errors are swallowed and the path is returned
        ''' anyway.
        ''' </summary>
        Public Shared Function SqlScriptsFolder() As String
            Dim folder As String = String.Empty
            Try
                folder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Welsanex Point Of Sale\SqlScripts\"
                If Not Directory.Exists(Left(folder, Len(folder) - 1)) Then
                    Directory.CreateDirectory(Left(folder, Len(folder) - 1))
                End If
            Catch ex As Exception
            End Try
            Return folder
        End Function
        ''' <summary>
        ''' Builds and creates the WebView2Cache folder the same way SqlScriptsFolder does. If
        ''' anything throws before the assignment, the function's return variable stays Nothing.
        ''' </summary>
        Public Shared Function WebView2CacheFolder() As String
            Try
                Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Welsanex Point Of Sale\WebView2Cache\"
                If Not Directory.Exists(Left(folder, Len(folder) - 1)) Then
                    Directory.CreateDirectory(Left(folder, Len(folder) - 1))
                End If
                WebView2CacheFolder = folder
            Catch ex As Exception
            End Try
        End Function
        ''' <summary>
        ''' Runs a SQL script file batch by batch, splitting it at lines that read GO, ignoring case
        ''' and surrounding spaces, and dropping lines that start with "-- ". Batches containing
        ''' DROP, CREATE or ALTER DATABASE run without a transaction, since SQL Server rejects those
        ''' statements inside one. Every other batch runs in its own transaction, committed on
        ''' success and rolled back on failure. A failing batch is swallowed so later batches still
        ''' run.
        ''' </summary>
        Public Shared Sub SqlServerScriptExecute(ScriptPath As String, Optional database As String = "master")
            Dim connString As String = DatabaseRoutines.SQLServerConnectionStringNoProviderNoDatabase()
            ' For master no database is named in the connection string; any other database is
            ' appended as database=.
            If database <> "master" Then connString = connString & ";database=" & database

            Dim conn As SqlConnection = New SqlConnection(connString)
            Dim cmd As SqlCommand
            Dim reader As StreamReader = Nothing
            Dim script As StringBuilder = Nothing
            Dim line As String = String.Empty
            Dim trimmedLine As String = String.Empty

            ' The connection opens before the Try, so a connection failure reaches the caller.
            conn.Open()

            Try
                reader = New StreamReader(ScriptPath)
                script = New StringBuilder()

                Do
                    line = reader.ReadLine()
                    ' The trimmed, uppercased copy is used only for the GO and comment tests; the
                    ' script collects the original lines.
                    trimmedLine = Trim(line).ToUpper()

                    If Not (trimmedLine Is Nothing Or trimmedLine.StartsWith("-- ")) Then
                        ' A GO line ends the current batch and is never sent itself. A GO with
                        ' nothing collected does nothing.
                        If trimmedLine = "GO" Then
                            If script.Length > 0 Then
                                If script.ToString().Contains("DROP DATABASE") Or script.ToString().Contains("CREATE DATABASE") Or script.ToString().Contains("ALTER DATABASE") Then
                                    cmd = conn.CreateCommand()
                                    cmd.Transaction = Nothing
                                    cmd.CommandType = CommandType.Text
                                    cmd.CommandText = script.ToString()
                                    Try
                                        cmd.ExecuteNonQuery()
                                    Catch ex As SqlException
                                    Catch ex As Exception
                                    Finally
                                        ' The buffer is cleared whether the batch succeeded or
                                        ' not, so a failed batch is never resent with the next
                                        ' one.
                                        script.Clear()
                                    End Try
                                Else
                                    Dim trans As SqlTransaction = conn.BeginTransaction()
                                    cmd = conn.CreateCommand()
                                    cmd.Transaction = trans
                                    cmd.CommandType = CommandType.Text
                                    cmd.CommandText = script.ToString()
                                    Try
                                        cmd.ExecuteNonQuery()
                                        trans.Commit()
                                    Catch ex As SqlException
                                        ' A SqlTransaction's Connection is Nothing once it has
                                        ' been committed or rolled back. The message check also
                                        ' skips Rollback when the server reports it already rolled
                                        ' back, which keeps Rollback from throwing here.
                                        If Not ex.Message.Contains("The transaction is rolled back.") AndAlso trans.Connection IsNot Nothing Then
                                            trans.Rollback()
                                        End If
                                    Catch ex As Exception
                                        If trans.Connection IsNot Nothing Then
                                            trans.Rollback()
                                        End If
                                    Finally
                                        script.Clear()
                                    End Try
                                End If
                            End If
                        ElseIf script.Length > 0 Then
                            ' Lines after the first are joined with CRLF so multi-line statements
                            ' keep their line breaks.
                            script.Append(vbCrLf & line)
                        Else
                            script.Append(line)
                        End If
                    End If
                Loop While line IsNot Nothing

                ' Text after the last GO, or a whole script with no GO, runs here without a
                ' transaction.
                If script.Length > 0 Then
                    cmd = conn.CreateCommand()
                    cmd.CommandType = CommandType.Text
                    cmd.CommandText = script.ToString()
                    Try
                        cmd.ExecuteNonQuery()
                    Catch ex As SqlException
                    Catch ex As Exception
                    End Try
                    script.Clear()
                End If

            Catch ex As ApplicationException
                ' Only ApplicationException reaches the caller. Other errors are dropped, and
                ' Finally still closes the reader and the connection.
                Throw
            Catch ex As Exception
            Finally
                If reader IsNot Nothing Then
                    reader.Close()
                End If
                conn.Close()
            End Try
        End Sub
        Public Shared Sub ExternalTriggerCustomerReceipt(orderId As Integer)
        End Sub
        ''' <summary>
        ''' Opens a connection and runs a one-row query against Users. It returns True when both
        ''' succeed and False on SqlException; other exception types fault the returned task.
        ''' DebuggerNonUserCode marks the method as non-user code for the debugger.
        ''' </summary>
        <DebuggerNonUserCode>
        Public Shared Async Function SqlServerConnectionTest() As Task(Of Boolean)
            Try
                Dim DBcn As SqlConnection
                Dim Sql As String = String.Empty

                Sql = "Select Top 1 UserId From Users"

                DBcn = New SqlConnection(ConnectionString.ConnString(False))
                DBcn.Open()

                Dim cmd As SqlCommand = New SqlCommand(Sql, DBcn)
                Await cmd.ExecuteNonQueryAsync()

                DBcn.Close() : DBcn.Dispose() : DBcn = Nothing

                Return True
            Catch ex As SqlException
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Builds the first name, a space, and the first letter of the last name. The final Trim
        ''' removes the leading space when the first name is empty, leaving just the initial. It
        ''' returns an empty string when the user is missing or on error.
        ''' </summary>
        Public Shared Async Function UserFirstLastInitial(userId As Integer) As Task(Of String)
            Try
                Dim DBcn As SqlConnection
                Dim DBcm As SqlCommand
                Dim DBdr As SqlDataReader
                Dim Sql As String
                Dim TempStr As String = String.Empty

                Sql = "Select UserId, FirstName, LastName From Users Where UserId = " & userId.ToString

                DBcn = New SqlConnection(ConnectionString.ConnString(False))
                DBcn.Open()
                DBcm = New SqlCommand(Sql, DBcn)
                DBdr = Await DBcm.ExecuteReaderAsync()

                Dim fName As String, lName As String

                While (Await DBdr.ReadAsync())
                    fName = DbHelpers.StringOrDefault(DBdr.Item("FirstName"), String.Empty)
                    lName = DbHelpers.StringOrDefault(DBdr.Item("LastName"), String.Empty)
                    If fName.Length > 0 Then TempStr = fName
                    If lName.Length > 0 Then TempStr &= " " & Left(lName, 1)
                End While
                DBcm.Dispose() : DBdr.Close()
                DBcn.Close() : DBcn.Dispose()

                TempStr = TempStr.Trim

                Return TempStr

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "UserFirstLastInitial")
                Return String.Empty
            End Try
        End Function
        ''' <summary>
        ''' Same lookup as UserFirstLastInitial, but it appends the full last name. On error it
        ''' returns the fixed text "User full name error".
        ''' </summary>
        Public Shared Async Function UserFullName(userId As Integer) As Task(Of String)
            Try
                Dim DBcn As SqlConnection
                Dim DBcm As SqlCommand
                Dim DBdr As SqlDataReader
                Dim Sql As String
                Dim TempStr As String = String.Empty

                Sql = "Select UserId, FirstName, LastName From Users Where UserId = " & userId.ToString

                DBcn = New SqlConnection(ConnectionString.ConnString(False))

                DBcn.Open()
                DBcm = New SqlCommand(Sql, DBcn)
                DBdr = Await DBcm.ExecuteReaderAsync()

                Dim fName As String, lName As String
                While (Await DBdr.ReadAsync())
                    fName = DbHelpers.StringOrDefault(DBdr.Item("FirstName"), String.Empty)
                    lName = DbHelpers.StringOrDefault(DBdr.Item("LastName"), String.Empty)
                    If fName.Length > 0 Then TempStr = fName
                    If lName.Length > 0 Then TempStr &= " " & lName
                End While
                DBcm.Dispose() : DBdr.Close()
                DBcn.Close() : DBcn.Dispose()

                TempStr = TempStr.Trim

                Return TempStr

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "UserFullName")
                Return "User full name error"
            End Try
        End Function
        ''' <summary>
        ''' Like UserFullName, but without the final Trim, so an empty first name leaves a leading
        ''' space. Errors return "USER NAME ERROR".
        ''' </summary>
        Public Shared Async Function UserFullNameFirstLast(userId As Integer) As Task(Of String)
            Try
                Dim DBcn As SqlConnection
                Dim DBcm As SqlCommand
                Dim DBdr As SqlDataReader
                Dim Sql As String = String.Empty
                Dim TempStr As String = String.Empty

                Sql = "Select FirstName, LastName From Users Where UserId = " & userId

                DBcn = New SqlConnection(ConnectionString.ConnString(False))
                DBcn.Open()
                DBcm = New SqlCommand(Sql, DBcn)
                DBdr = Await DBcm.ExecuteReaderAsync()

                Dim fName As String, lName As String

                While (Await DBdr.ReadAsync())
                    fName = DbHelpers.StringOrDefault(DBdr.Item("FirstName"), String.Empty)
                    lName = DbHelpers.StringOrDefault(DBdr.Item("LastName"), String.Empty)
                    If fName.Length > 0 Then TempStr = fName
                    If lName.Length > 0 Then TempStr &= " " & lName
                End While

                DBcm.Dispose() : DBdr.Close()
                DBcn.Close() : DBcn.Dispose()

                Return TempStr

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "UserFullNameFirstLast")
                Return "USER NAME ERROR"
            End Try
        End Function
        ''' <summary>
        ''' Returns the UserId stored on the ticket, or 0 when the ticket is missing or on error.
        ''' </summary>
        Public Shared Async Function UserIdFromOrderId(orderId As Integer) As Task(Of Integer)
            Try
                Dim Sql As String = String.Empty
                Dim cmd As SqlCommand
                Dim RS As SqlDataReader
                Dim DBcn As SqlConnection
                Dim UserId As Integer = 0

                Sql = "Select UserId From Tickets Where TicketId = " & orderId

                DBcn = New SqlConnection(ConnectionString.ConnString(False))

                DBcn.Open()
                cmd = New SqlCommand(Sql, DBcn)
                RS = Await cmd.ExecuteReaderAsync()

                While (Await RS.ReadAsync())
                    UserId = RS.Item("UserId")
                End While

                cmd.Dispose()
                RS.Close()
                DBcn.Close() : DBcn.Dispose()

                Return UserId

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "UserIdFromOrderId")
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Builds the same text as UserFirstLastInitial, but without the final Trim. Errors return
        ''' "USER NAME ERROR".
        ''' </summary>
        Public Shared Async Function UserNameFirstLastInitial(UserId As Integer) As Task(Of String)
            Try

                Dim Sql As String = String.Empty
                Dim cmd As SqlCommand
                Dim RS As SqlDataReader
                Dim TempStr As String = String.Empty
                Dim DBcn As SqlConnection

                Sql = "Select FirstName, LastName From Users Where UserId = " & UserId

                DBcn = New SqlConnection(ConnectionString.ConnString(False))
                DBcn.Open()
                cmd = New SqlCommand(Sql, DBcn)
                RS = Await cmd.ExecuteReaderAsync()

                Dim fName As String, lName As String

                While (Await RS.ReadAsync())
                    fName = DbHelpers.StringOrDefault(RS.Item("FirstName"), String.Empty)
                    lName = DbHelpers.StringOrDefault(RS.Item("LastName"), String.Empty)
                    If fName.Length > 0 Then TempStr = fName
                    If lName.Length > 0 Then TempStr &= " " & Left(lName, 1)
                End While

                cmd.Dispose()
                RS.Close()
                DBcn.Close() : DBcn.Dispose()

                Return TempStr

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "UserNameFirstLastInitial")
                Return "USER NAME ERROR"
            End Try
        End Function
        ''' <summary>
        ''' Cuts the text to length, trims both ends, then right-pads with spaces to exactly length
        ''' characters. For example, " ab" with length 5 becomes "ab   ". Because trimming happens
        ''' after cutting, inner spaces near the cut can also disappear before padding. A negative
        ''' length makes Left throw, and the text comes back unchanged.
        ''' </summary>
        Public Shared Function PadSpaces(text As String, length As Integer) As String
            Try
                Dim TempStr As String = text
                TempStr = Trim(Left(TempStr, length))
                If Len(TempStr) < length Then
                    For i As Integer = 1 To length - Len(TempStr)
                        TempStr &= " "
                    Next
                End If
                Return TempStr
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "PadSpaces")
                Return text
            End Try
        End Function
        ''' <summary>
        ''' Returns the Image1 bytes for the id, or Nothing when no row matches or on error.
        ''' </summary>
        Public Shared Async Function ImageFromId(Id As Integer) As Task(Of Byte())
            Try
                Using db = New AppDBContext()
                    Return Await db.Images.Where(Function(x) x.ImageId = Id).Select(Function(x) x.Image1).FirstOrDefaultAsync()
                End Using
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex, "ImageFromId")
                Return Nothing
            End Try
        End Function
        Public Shared Sub ListNamedColorsToImmediateWindow()
        End Sub
    End Class
End Namespace
