' Builds the point-of-sale theme and title-bar settings from stored settings, and writes the
' title-bar flags back. GetAppTheme reads each color through MiscUtilities and runs it through
' IsHexColor. When that check fails it puts in a named or fixed fallback. GetAppName supplies the
' display name from a text file beside the app. GetTitleBar and SaveTitleBar are a read/write pair
' over the same fifteen boolean keys, so a key renamed in one must be renamed in the other. Every
' method catches its own exceptions, logs them through ErrorLog and returns a default instead of
' throwing.
Imports System.Text.Json
Imports LormeTia
Imports PosExtensions.Utilities
Imports SettingsHelpers

Public Class _theme

    ''' <summary>
    ''' Returns the contents of AppName.txt next to the app, or "ZenraRex" when the file is missing
    ''' or cannot be read.
    ''' </summary>
    Public Shared Function GetAppName() As String
        Try
            If IO.File.Exists(MiscUtilities.AppPath() & "\AppName.txt") Then
                ' ReadAllText returns the file's text unchanged, so a trailing line break stays in
                ' the name and ends up before the " 8" suffix that GetAppTheme appends.
                Return IO.File.ReadAllText(MiscUtilities.AppPath() & "\AppName.txt")
            Else
                Return "ZenraRex"
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "ZenraRex"
        End Try
    End Function

    Public Shared Function IsHexColor(color As String) As Boolean
        Try
            ' Only the leading "#" and a total length of nine are checked, as in "#FF228B22". The
            ' remaining characters are not validated, and a seven-character value such as
            ' "#228B22" returns False. A Nothing argument throws on StartsWith, is caught below
            ' and also returns False.
            Return color.StartsWith("#") AndAlso color.Length = 9
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each color property is read, tested with IsHexColor and replaced by its fallback when the
    ''' test fails. A stored "#FF228B22" for ContinueButton is kept, while a named or empty value
    ''' becomes "ForestGreen".
    ''' </summary>
    Public Shared Async Function GetAppTheme() As Task(Of AppTheme)
        Try
            Dim appTheme As New AppTheme
            ' The two theme strings are read once into locals here for the ...String properties
            ' further down. The validated AppThemeLight and AppThemeDark properties are read
            ' separately.
            Dim lightThemeString = Await MiscUtilities.GetString("AppThemeLight", "")
            Dim darkThemeString = Await MiscUtilities.GetString("AppThemeDark", "")

            appTheme.BusinessName = Await MiscUtilities.GetString("BusinessName", "")
            ' For example, "ZenraRex" becomes "ZenraRex 8".
            appTheme.AppName = GetAppName() & " 8"
            ' Fallbacks differ by property: the dark theme falls back to "DarkSlateGray", most
            ' other properties to "LightSlateGray", and the continue, cancel, backspace and
            ' order-entry buttons to their own colors.
            appTheme.AppThemeDark = Await MiscUtilities.GetString("AppThemeDark", "")
            If Not IsHexColor(appTheme.AppThemeDark) Then
                appTheme.AppThemeDark = "DarkSlateGray"
            End If
            appTheme.AppThemeLight = Await MiscUtilities.GetString("AppThemeLight", "")
            If Not IsHexColor(appTheme.AppThemeLight) Then
                appTheme.AppThemeLight = "LightSlateGray"
            End If

            appTheme.TitleBarForeground = Await MiscUtilities.GetString("TitleBarForeground", "")
            If Not IsHexColor(appTheme.TitleBarForeground) Then
                appTheme.TitleBarForeground = "LightSlateGray"
            End If

            appTheme.NewOrderBackground = Await MiscUtilities.GetString("NewOrderBackground", "")
            If Not IsHexColor(appTheme.NewOrderBackground) Then
                appTheme.NewOrderBackground = "LightSlateGray"
            End If

            appTheme.NewOrderButtons = Await MiscUtilities.GetString("NewOrderButtons", "")
            If Not IsHexColor(appTheme.NewOrderButtons) Then
                appTheme.NewOrderButtons = "LightSlateGray"
            End If

            appTheme.TransactionBackground = Await MiscUtilities.GetString("TransactionBackground", "")
            If Not IsHexColor(appTheme.TransactionBackground) Then
                appTheme.TransactionBackground = "LightSlateGray"
            End If

            appTheme.TransactionButtons = Await MiscUtilities.GetString("TransactionButtons", "")
            If Not IsHexColor(appTheme.TransactionButtons) Then
                appTheme.TransactionButtons = "LightSlateGray"
            End If

            appTheme.ContinueButton = Await MiscUtilities.GetString("ContinueButton", "")
            If Not IsHexColor(appTheme.ContinueButton) Then
                appTheme.ContinueButton = "ForestGreen"
            End If

            appTheme.CancelButton = Await MiscUtilities.GetString("CancelButton", "")
            If Not IsHexColor(appTheme.CancelButton) Then
                appTheme.CancelButton = "Crimson"
            End If

            appTheme.BackspaceButton = Await MiscUtilities.GetString("BackspaceButton", "")
            If Not IsHexColor(appTheme.BackspaceButton) Then
                appTheme.BackspaceButton = "Goldenrod"
            End If

            appTheme.OrderEntryScreenFunctions = Await MiscUtilities.GetString("OrderEntryScreenFunctions", "")
            If Not IsHexColor(appTheme.OrderEntryScreenFunctions) Then
                appTheme.OrderEntryScreenFunctions = "#0B4153"
            End If

            appTheme.OrderEntryScreenSubmitButton = Await MiscUtilities.GetString("OrderEntryScreenSubmitButton", "")
            If Not IsHexColor(appTheme.OrderEntryScreenSubmitButton) Then
                appTheme.OrderEntryScreenSubmitButton = "ForestGreen"
            End If

            appTheme.OrderEntryScreenSettleButtons = Await MiscUtilities.GetString("OrderEntryScreenSettleButtons", "")
            If Not IsHexColor(appTheme.OrderEntryScreenSettleButtons) Then
                appTheme.OrderEntryScreenSettleButtons = "DimGray"
            End If

            If IsHexColor(lightThemeString) Then
                appTheme.AppThemeLightString = lightThemeString
            Else
                appTheme.AppThemeLightString = "LightSlateGray"
            End If

            If IsHexColor(darkThemeString) Then
                appTheme.AppThemeDarkString = darkThemeString
            Else
                appTheme.AppThemeDarkString = "DarkSlateGray"
            End If

            appTheme.AppThemeLightString = lightThemeString
            appTheme.AppThemeDarkString = darkThemeString

            ' Unlike TitleBarForeground above, this property takes the stored text without the
            ' IsHexColor check. It can therefore hold a value that the validated property replaced
            ' with its fallback.
            appTheme.TitleBarForegroundString = Await MiscUtilities.GetString("TitleBarForeground", "")
            appTheme.ButtonCornerRadius = Await MiscUtilities.GetNumeric("ButtonCornerRadius", 0)
            ' CInt rounds any fractional value to the nearest whole number, with halves going to
            ' the even neighbour. For example, 12.5 becomes 12 and 13.5 becomes 14.
            appTheme.MenuItemButtonFontSize = CInt(Await MiscUtilities.GetNumeric("MenuItemButtonFontSize", 0))
            Return appTheme
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Reached when any read or assignment above throws. The caller gets a fresh AppTheme
            ' whose values come from that class's own initializers, not from the fallbacks chosen
            ' in this method.
            Return New AppTheme
        End Try
    End Function

    ''' <summary>
    ''' Reads the same fifteen keys that SaveTitleBar writes, one awaited call at a time, passing
    ''' False as each default. An exception on any read discards the partly filled object and
    ''' returns a fresh TitleBar instead.
    ''' </summary>
    Public Shared Async Function GetTitleBar() As Task(Of TitleBar)
        Try
            Dim titleBar As New TitleBar
            With titleBar
                .Visibility = Await MiscUtilities.GetBool("TitleBarVisible", False)
                .DateTime = Await MiscUtilities.GetBool("TitleBarDateTime", False)
                .BusinessName = Await MiscUtilities.GetBool("TitleBarBusinessName", False)
                .MinimizeButton = Await MiscUtilities.GetBool("TitleBarMinimizeButton", False)
                .PowerButton = Await MiscUtilities.GetBool("TitleBarPowerButton", False)
                .MaximizeButton = Await MiscUtilities.GetBool("TitleBarMaximizeButton", False)
                .CloseButton = Await MiscUtilities.GetBool("TitleBarCloseButton", False)
                .BackOfficeButton = Await MiscUtilities.GetBool("TitleBarBackOfficeButton", False)
                .DatabaseUpdateButton = Await MiscUtilities.GetBool("TitleBarDatabaseUpdateButton", False)
                .EmployeeMessagesButton = Await MiscUtilities.GetBool("TitleBarEmployeeMessagesButton", False)
                .HelpButton = Await MiscUtilities.GetBool("TitleBarHelpButton", False)
                .DatabaseSettingsButton = Await MiscUtilities.GetBool("TitleBarDatabaseSettingsButton", False)
                .ThemeEditorButton = Await MiscUtilities.GetBool("TitleBarThemeEditorButton", False)
                .ScreenCaptureButton = Await MiscUtilities.GetBool("TitleBarScreenCaptureButton", False)
                .NotificationsBottom = Await MiscUtilities.GetBool("TitleBarNotificationsBottom", False)
            End With
            Return titleBar
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New TitleBar
        End Try
    End Function

    ''' <summary>
    ''' The saves run one after another with no rollback. If the seventh key fails, the first six
    ''' stay written and the method returns False. A Nothing titleBar fails on the first member
    ''' access and also returns False.
    ''' </summary>
    Public Shared Async Function SaveTitleBar(ByVal titleBar As TitleBar) As Task(Of Boolean)
        Try
            With titleBar
                Await DatabaseRoutines.SaveBool("TitleBarVisible", .Visibility)
                Await DatabaseRoutines.SaveBool("TitleBarDateTime", .DateTime)
                Await DatabaseRoutines.SaveBool("TitleBarBusinessName", .BusinessName)
                Await DatabaseRoutines.SaveBool("TitleBarMinimizeButton", .MinimizeButton)
                Await DatabaseRoutines.SaveBool("TitleBarPowerButton", .PowerButton)
                Await DatabaseRoutines.SaveBool("TitleBarMaximizeButton", .MaximizeButton)
                Await DatabaseRoutines.SaveBool("TitleBarCloseButton", .CloseButton)
                Await DatabaseRoutines.SaveBool("TitleBarBackOfficeButton", .BackOfficeButton)
                Await DatabaseRoutines.SaveBool("TitleBarDatabaseUpdateButton", .DatabaseUpdateButton)
                Await DatabaseRoutines.SaveBool("TitleBarEmployeeMessagesButton", .EmployeeMessagesButton)
                Await DatabaseRoutines.SaveBool("TitleBarHelpButton", .HelpButton)
                Await DatabaseRoutines.SaveBool("TitleBarDatabaseSettingsButton", .DatabaseSettingsButton)
                Await DatabaseRoutines.SaveBool("TitleBarThemeEditorButton", .ThemeEditorButton)
                Await DatabaseRoutines.SaveBool("TitleBarScreenCaptureButton", .ScreenCaptureButton)
                Await DatabaseRoutines.SaveBool("TitleBarNotificationsBottom", .NotificationsBottom)
            End With
            ' True only means that all fifteen SaveBool calls completed without throwing. It does
            ' not confirm that the stored values can be read back.
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
