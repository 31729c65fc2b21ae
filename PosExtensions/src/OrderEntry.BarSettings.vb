' Reads five on/off bar and lounge settings from the BarLounge registry section, with one shared
' function for each value name. Each function reads the registry on every call, with no caching.
' Only the exact string "1" counts as True. On any exception the function logs it under its own
' name and returns False.
Imports LormeTia
Imports SettingsHelpers
Partial Public Class OrderEntry
#Region "Bar settings"
    Public Shared Function BarSettingHideBarAddRound() As Boolean
        Dim result As Boolean
        Try
            ' This is an exact string match, so values such as "true", "01" or " 1" all give
            ' False.
            result = RegistryHelpers.RegRead("BarLounge", "HideBarAddRound") = "1"
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(BarSettingHideBarAddRound))
            result = False 'if cant be retrived, return false 
        End Try
        Return result
    End Function

    Public Shared Function BarSettingHideBarRecall() As Boolean
        Dim result As Boolean
        Try
            result = RegistryHelpers.RegRead("BarLounge", "HideBarRecall") = "1"
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(BarSettingHideBarRecall))
            result = False  'if cant be retrived, return false 
        End Try
        Return result
    End Function

    Public Shared Function BarSettingHideBarRecipes() As Boolean
        Dim result As Boolean
        Try
            result = RegistryHelpers.RegRead("BarLounge", "HideBarRecipes") = "1"
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(BarSettingHideBarRecipes))
            result = False  'if cant be retrived, return false 
        End Try
        Return result
    End Function

    Public Shared Function BarSettingHideBarShortcuts() As Boolean
        Dim result As Boolean
        Try
            result = RegistryHelpers.RegRead("BarLounge", "HideBarShortcuts") = "1"
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(BarSettingHideBarShortcuts))
            result = False  'if cant be retrived, return false 
        End Try
        Return result
    End Function

    Public Shared Function BarSettingTerminalLocatedAtBar() As Boolean
        Dim result As Boolean
        Try
            ' To add a setting, copy this shape and change the value name and the NameOf argument,
            ' so log entries stay traceable.
            result = RegistryHelpers.RegRead("BarLounge", "TerminalLocatedAtBar") = "1"
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(BarSettingTerminalLocatedAtBar))
            result = False  'if cant be retrived, return false 
        End Try
        Return result
    End Function

#End Region

End Class
