' Loads settings and reference lists from the HTTP service into the repository's shared
' properties. Each method awaits one HttpClient call and either returns the result or copies it
' into a new list on a repository property. On any exception it writes to ErrorLog and does not
' rethrow: setting lookups return a default, and list loaders leave the property as it was.
' GetUsers also fills derived display fields on each user.
Imports System.ComponentModel
Imports System.Net.Http
Imports LormeTia
Imports HttpClientAPI
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class Repository
    Implements INotifyPropertyChanged
    Implements IRepository

#Region "settings"

    ''' <summary>
    ''' False is passed to HttpClient as the default and is also returned when the call throws, so
    ''' callers cannot tell a failed lookup from a setting that is false.
    ''' </summary>
    Public Async Function GetBooleanSetting(ByVal settingKey As String) As Task(Of Boolean) Implements IRepository.GetBooleanSetting
        Try
            Return Await HttpClient.BooleanSetting(settingKey, False)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetBooleanSetting", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\Data\Repository\Repository.vb", 174)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Follows the same pattern as GetBooleanSetting: String.Empty is both the default passed along
    ''' and the value returned on failure.
    ''' </summary>
    Public Async Function GetStringSetting(ByVal settingKey As String) As Task(Of String) Implements IRepository.GetStringSetting
        Try
            Return Await HttpClient.StringSetting(settingKey, String.Empty)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetStringSetting", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\Data\Repository\Repository.vb", 183)
            Return String.Empty
        End Try
    End Function

    Private Async Function GetLanguageList() As Task
        Try
            ' Copies the fetched sequence into a new List, so LanguageList never aliases the
            ' client's collection; on failure it keeps its previous value.
            LanguageList = New List(Of Language)(Await HttpClient.GetLanguageList())
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetLanguageList", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\Data\Repository\Repository.vb", 200)
        End Try
    End Function

    Private Async Function GetKeyboardMapList() As Task
        Try
            KeyboardMapList = New List(Of KeyboardMap)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetKeyboardMapList", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\Data\Repository\Repository.vb", 212)
        End Try
    End Function

#End Region

#Region "Misc Welsanex"
    Public Async Function GetUsers() As Task Implements IRepository.GetUsers
        Try
            ' Users is replaced before the loop runs, so an exception partway through leaves later
            ' users without their derived name fields.
            Users = New List(Of User)(Await HttpClient.GetUsers())
            For Each currentUser As User In Users
                currentUser.FullNameFirstLast = currentUser.FirstName & " " & currentUser.LastName
                currentUser.FullNameLastFirst = currentUser.LastName & " " & currentUser.FirstName
                ' Left returns at most one character. For example, FirstName "Ann" with LastName
                ' "Lee" gives "Ann L", and an empty LastName gives "Ann ".
                currentUser.NameFirstLastInitial = currentUser.FirstName & " " & Left(currentUser.LastName, 1)
                currentUser.CashDrawerAssignment = 1
                ' Trim and Len from Microsoft.VisualBasic treat Nothing, empty and whitespace-only
                ' serials alike as unassigned.
                If Len(Trim(currentUser.iButtonSN)) = 0 Then
                    currentUser.iButtonSN = "iBUTTON NOT ASSIGNED"
                End If

            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetUsers", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\Data\Repository\Repository.vb", 231)
        End Try

    End Function


    Private Async Function GetWordFilters() As Task
        Try
            ' Follows the same copy-into-new-list pattern as GetLanguageList; WordFilters is left
            ' unchanged if the fetch throws.
            WordFilters = New List(Of WordFilter)(Await HttpClient.GetWordFilters)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetWordFilters", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\Data\Repository\Repository.vb", 238)
        End Try
    End Function


    Private Async Function GetOrderEventDefinitions() As Task
        Try
            OrderEventDefinitions = New List(Of OrderEventDefinition)(Await HttpClient.GetOrderEventDefinitions)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetOrderEventDefinitions", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\Data\Repository\Repository.vb", 245)
        End Try
    End Function

#End Region

End Class
