Imports WelsanexLogging
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia
Imports SettingsHelpers
Imports NormeVia.ViewModels

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    ' The results of the Search Control. Try to find the item and add it to the order.
    Public Async Function SearchResultSelected(id As Integer) As Task
        Try
            ' The same ID is added from either the regular menu or the bar menu, depending on
            ' which menu the search was run against.
            If SearchRegularMenuSelected Then
                ' Call the Regular item add....
                Await AddRegularMenuItemAsync(id, False, False)
            Else
                ' Call it as a Bar menu Id....
                Await AddBarMenuItem(id)
            End If
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the caller never sees the add fail.
            WriteErrorLog(ex)
        End Try
    End Function


End Class
End Namespace
