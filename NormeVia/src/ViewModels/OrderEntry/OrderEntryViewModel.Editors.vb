' Handles a LoadEditorMessage: the editor type picks which record to fetch, and the editor flags
' are set only after the fetch returns, so any failure is logged and leaves the editor hidden.
Imports LormeTia
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions
Imports SettingsHelpers
Imports Xamarin.Essentials
Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits ViewModels.Base.BaseViewModel

    Private Async Function LoadEditor(args As LoadEditorMessage) As Task
        Try
            Select Case args.EditorType


                Case EditorType.MenuItems
                    ' With no matching RowGuid, lastItem is Nothing, so the next line throws and
                    ' the catch logs it.
                    Dim lastItem = RegularMenuItems.Where(Function(p) p.RowGuid = args.RowGuid).FirstOrDefault()
                    EditRegularMenuItem = Await HttpClient.GetRegularMenuItem(lastItem.RegularItemId)
                    EditorHeader = "EDIT MENU ITEM"
                    ItemEditorVisible = True
                    RegularMenuItemEditorVisible = True

            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
