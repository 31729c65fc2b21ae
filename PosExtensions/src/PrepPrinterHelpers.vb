' Gathers prep (kitchen) printer settings for the point-of-sale side and cleans ticket text.
' Per-printer values come from registry keys named "Peripherals\RemotePrinter" plus the printer
' number. Printer selection strings are read by character position. GetPrepPrinterSettings
' combines three sources into one object: the device rows loaded by GetPrepPrinterDeviceSettings,
' stored bool and numeric settings, and translated label text. Every method logs any exception and
' returns a fallback value (empty, False, the input or Nothing) rather than throwing.
Imports Newtonsoft.Json.Linq
Public Class PrepPrinterHelpers

    ''' <summary>
    ''' The key is built by appending the number, so printerId 3 reads value "PrinterName" under
    ''' "Peripherals\RemotePrinter3". A read failure is logged and gives an empty string, so callers
    ''' cannot tell a failed read from an unnamed printer.
    ''' </summary>
    Public Shared Function PrepPrinterName(ByVal printerId As Integer) As String
        Try
            Dim tmpStr As String = String.Empty
            tmpStr = SettingsHelpers.RegistryHelpers.RegRead("Peripherals\RemotePrinter" & printerId, "PrinterName")
            Return tmpStr
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' True only when the stored value is exactly "1". Any other value, such as "0", "true" or
    ''' empty, gives False, and so does a read error.
    ''' </summary>
    Public Shared Function PrepPrinterSeparateLineFeedCut(ByVal printerId As Integer) As Boolean
        Try
            Return SettingsHelpers.RegistryHelpers.RegRead("Peripherals\RemotePrinter" & printerId, "SeparateLineFeedCut") = "1"
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each "#" and "@" becomes a space and each apostrophe becomes a backtick, so the length stays
    ''' the same. For example, "O'Neil #4" becomes "O`Neil  4". Nothing as input throws on Replace,
    ''' and the catch turns that into an empty string.
    ''' </summary>
    Public Shared Function CleanNameAddress(ByVal tmpStr As String) As String
        Try
            Dim result As String = String.Empty
            result = tmpStr.Replace("#", " ").Replace("@", " ").Replace("'", "`")

            Return result
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Uses the same exact "1" rule as SeparateLineFeedCut, so a missing value or a read error
    ''' leaves the printer treated as disabled.
    ''' </summary>
    Public Shared Function PrepPrinterEnabled(ByVal printerId As Integer) As Boolean
        Try
            Return SettingsHelpers.RegistryHelpers.RegRead("Peripherals\RemotePrinter" & printerId, "Enabled") = "1"
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' None of the replacement tokens contains a control byte, an apostrophe or "#", so a later
    ''' Replace in the chain never rewrites a token made by an earlier one. Nothing as input throws,
    ''' and the catch then returns that same Nothing.
    ''' </summary>
    Public Shared Function CleanPrepTextX(ByVal prepText As String) As String
        Try
            Dim result As String = String.Empty
            ' Control bytes and quote characters become text tokens, so the ticket text can be
            ' stored or passed on without raw control codes. For example, "A'B#" becomes
            ' "A&quote&B&pound&". A line feed becomes "&a&" and ESC becomes "&bbbb&".
            result = prepText.Replace(Microsoft.VisualBasic.Strings.ChrW(0), "&0&").Replace(Microsoft.VisualBasic.Strings.ChrW(1), "&1&").Replace(Microsoft.VisualBasic.Strings.ChrW(10), "&a&").Replace(Microsoft.VisualBasic.Strings.ChrW(27), "&bbbb&").Replace(Microsoft.VisualBasic.Strings.ChrW(29), "&d&").Replace("'", "&quote&").Replace("#", "&pound&")
            Return result
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            'return the original
            Return prepText
        End Try
    End Function
    ''' <summary>
    ''' Mid is 1-based, so printer n is selected when character n is "1". For example, with "0110"
    ''' printer 2 gives True and printer 4 gives False. A printerId past the end of the string gives
    ''' False because Mid returns an empty string. A printerId of 0 or less makes Mid throw, which
    ''' is logged and gives False.
    ''' </summary>
    Public Shared Function LabelPrinterStringFindPrinter(ByVal printerId As Integer, ByVal labelPrinterString As String) As Boolean
        Try
            Return Microsoft.VisualBasic.Strings.Mid(labelPrinterString, printerId, 1) = "1"
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Works the same way as LabelPrinterStringFindPrinter, but on the prep printer selection
    ''' string.
    ''' </summary>
    Public Shared Function PrepPrinterStringFindPrinter(ByVal printerId As Integer, ByVal prepPrinterString As String) As Boolean
        Try
            Return Microsoft.VisualBasic.Strings.Mid(prepPrinterString, printerId, 1) = "1"
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Each setting is awaited one after another. The keys default to False or 0 when absent. Some
    ''' keys differ from their property names; for example, "RemotePrinterOrderType" fills
    ''' RemotePrinterHeaderOrderType. Any exception discards the whole object and returns Nothing,
    ''' so callers never get a partly filled result.
    ''' </summary>
    Public Shared Async Function GetPrepPrinterSettings() As Task(Of LormeTia.PrepPrinterSettings)
        Try
            Dim prepPrinterSettings = New LormeTia.PrepPrinterSettings()
            With prepPrinterSettings   'being a bit lazy here
                ' If GetPrepPrinterDeviceSettings fails, it returns Nothing. The List constructor
                ' then throws on Nothing, so a database failure ends up as a Nothing result from
                ' this method.
                .PrepPrinterDeviceSettings = New List(Of LormeTia.PrepPrinterDeviceSetting)(Await GetPrepPrinterDeviceSettings())
                .RemoteDisplayEnabled = Await Utilities.MiscUtilities.GetBool("RemoteDisplayEnabled", False)
                .RemotePrinterHeaderOrderType = Await Utilities.MiscUtilities.GetBool("RemotePrinterOrderType", False)
                .RemotePrinterHeaderServerName = Await Utilities.MiscUtilities.GetBool("RemotePrinterServerName", False)
                .RemotePrinterHeaderTableName = Await Utilities.MiscUtilities.GetBool("RemotePrinterTableName", False)
                .RemotePrinterHeaderPrinterName = Await Utilities.MiscUtilities.GetBool("RemotePrinterPrinterName", False)
                .RemotePrintHeaderTime = Await Utilities.MiscUtilities.GetBool("RemotePrinterHeaderTime", False)
                .RemotePrinterHeaderTotalGuests = Await Utilities.MiscUtilities.GetBool("RemotePrinterHeaderTotalGuests", False)
                .RemotePrintFooterOrderType = Await Utilities.MiscUtilities.GetBool("RemotePrinterFooterOrderType", False)
                .RemotePrintFooterServerName = Await Utilities.MiscUtilities.GetBool("RemotePrinterFooterServerName", False)
                .RemotePrintFooterTableName = Await Utilities.MiscUtilities.GetBool("RemotePrinterFooterTableName", False)
                .RemotePrintFooterPrinterName = Await Utilities.MiscUtilities.GetBool("RemotePrinterFooterPrinterName", False)
                .RemotePrintFooterTime = Await Utilities.MiscUtilities.GetBool("RemotePrinterFooterTime", False)
                .RemotePrinterFooterTotalGuests = Await Utilities.MiscUtilities.GetBool("RemotePrinterFooterTotalGuests", False)
                .RemotePrintBarTabName = Await Utilities.MiscUtilities.GetBool("RemotePrintBarTabName", False)
                .RemotePrintGuestId = Await Utilities.MiscUtilities.GetBool("RemotePrintGuestId", False)
                .RemotePrinterMenuItemLineFeed = Await Utilities.MiscUtilities.GetBool("RemotePrinterMenuItemLineFeed", False)
                .RemotePrinterMenuItemLine = Await Utilities.MiscUtilities.GetBool("RemotePrinterMenuItemLine", False)
                .RemotePrintCustomerInfo = Await Utilities.MiscUtilities.GetBool("RemotePrintCustomerInfo", False)
                ' CInt rounds a fractional stored value with halves going to the even number, so
                ' 2.5 gives 2. A value outside the Integer range throws and makes the whole result
                ' Nothing.
                .RemoteLineFeedsTop = CInt(Await Utilities.MiscUtilities.GetNumeric("RemotePrinterLineFeedsTop", 0))
                .RemoteLineFeedsBottom = CInt(Await Utilities.MiscUtilities.GetNumeric("RemotePrinterLineFeedsBottom", 0))
                .PrintMenuItemRed = Await Utilities.MiscUtilities.GetBool("RemotePrinterMenuItemsRed", False)
                .PrintOptionalRed = Await Utilities.MiscUtilities.GetBool("RemotePrinterOptionalsRed", False)
                .RemoteDisplays = CInt(Await Utilities.MiscUtilities.GetNumeric("RemoteDisplaysInUse", 0))
                .RemotePrinterHeaderCustomerName = Await Utilities.MiscUtilities.GetBool("RemotePrinterHeaderCustomerName", False)
                .RemotePrinterFooterCustomerName = Await Utilities.MiscUtilities.GetBool("RemotePrinterFooterCustomerName", False)
                ' Each label is looked up by its English key under the common-text screen. The
                ' results are stored on the settings object so that ticket building needs no
                ' further translation calls.
                .GUEST_TEXT = Await _translations.TranStr(LormeTia.Enums.eScreenID.Common_Text, "GUEST")
                .GUESTS_TEXT = Await _translations.TranStr(LormeTia.Enums.eScreenID.Common_Text, "GUESTS")
                .CUSTOMERINFORMATION_TEXT = Await _translations.TranStr(LormeTia.Enums.eScreenID.Common_Text, "CUSTOMER INFORMATION")
                .CUSTOMER_TEXT = Await _translations.TranStr(LormeTia.Enums.eScreenID.Common_Text, "CUSTOMER")
                .TABLE_TEXT = Await _translations.TranStr(LormeTia.Enums.eScreenID.Common_Text, "TABLE")
                .SERVER_TEXT = Await _translations.TranStr(LormeTia.Enums.eScreenID.Common_Text, "SERVER")
                .REMOVEITEM_TEXT = Await _translations.TranStr(LormeTia.Enums.eScreenID.Common_Text, "REMOVE ITEM")
                .DONOTMAKE_TEXT = Await _translations.TranStr(LormeTia.Enums.eScreenID.Common_Text, "DO NOT MAKE")
                .DELAYORDER_TEXT = Await _translations.TranStr(LormeTia.Enums.eScreenID.Common_Text, "DELAY ORDER")
                .START_TEXT = Await _translations.TranStr(LormeTia.Enums.eScreenID.Common_Text, "START")
                .ORDERNOTES_TEXT = Await _translations.TranStr(LormeTia.Enums.eScreenID.Common_Text, "ORDER NOTES")
                .WEBORDER_TEXT = Await _translations.TranStr(LormeTia.Enums.eScreenID.Common_Text, "WEB ORDER")
                .BARTAB_TEXT = Await _translations.TranStr(LormeTia.Enums.eScreenID.Common_Text, "BAR TAB")
            End With
            Return prepPrinterSettings
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads the entire PrepPrinterDeviceSettings table into a list with no filtering. A failure is
    ''' logged and gives Nothing, not an empty list.
    ''' </summary>
    Public Shared Async Function GetPrepPrinterDeviceSettings() As Task(Of IEnumerable(Of LormeTia.PrepPrinterDeviceSetting))
        Try
            Using appDbContext = New LormeTia.AppDBContext()
                ' The query is awaited inside the Using block so the context stays open until the
                ' list is complete. Returning the task unawaited would dispose the context while
                ' the query was still running.
                Return Await Data.Entity.QueryableExtensions.ToListAsync(appDbContext.PrepPrinterDeviceSettings)
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
