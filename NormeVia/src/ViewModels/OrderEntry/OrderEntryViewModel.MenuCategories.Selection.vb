' Handles the user picking a menu category and adds free-text misc items to the order. When the
' requested category is missing from MenuCategories, the first category is selected instead. The
' category's minimum age is then checked against the age already verified for the order. If the
' customer passes, the category name and grid size are set, listeners are told that the category
' items changed, and the regular or bar menu is loaded and shown through messenger messages. Stock
' counts are refreshed afterwards when that setting is on.
Imports LormeTia
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Input
Imports System.Threading.Tasks

Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports Newtonsoft.Json
Imports PosExtensions
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel
        Inherits BaseViewModel

        Public Async Function MenuCategorySelected(menuCategoryId As Integer) As Task
            Try
                Dim menuTypeid As Integer = 0
                Dim catId As Integer = menuCategoryId
                ' Every MenuTypeId stored for the requested id is gathered, so an empty list means
                ' the id is not in MenuCategories.
                Dim MenuTypeIdlist = (From mcat In MenuCategories Where mcat.MenuCategoryId = menuCategoryId Select catMenuTypeId = mcat.MenuTypeId).ToList()
                If MenuTypeIdlist IsNot Nothing AndAlso MenuTypeIdlist.Count > 0 Then
                    SelectedMenuCategoryId = catId
                    menuTypeid = MenuTypeIdlist.FirstOrDefault().GetValueOrDefault()
                Else
                    ' Fallback: with a requested id of 7 that is not in the list and a first
                    ' category of id 2, the selection becomes category 2 and its menu type.
                    Dim menuCats = (From mcat In MenuCategories)
                    If menuCats.Count > 0 Then
                        SelectedMenuCategoryId = menuCats.FirstOrDefault().MenuCategoryId
                        menuTypeid = menuCats.FirstOrDefault().MenuTypeId.GetValueOrDefault()
                        catId = SelectedMenuCategoryId
                    Else
                        ' With no categories at all there is nothing to select, and the current
                        ' state is left as it is.
                        Return
                    End If
                End If
                ' A category whose MenuTypeId is Nothing gives 0 here, so nothing further happens,
                ' not even the stock refresh.
                If menuTypeid > 0 Then

                    ' This value is Nothing when the category sets no minimum age.
                    Dim AgeVerified As Integer? = (From mcat In MenuCategories Where mcat.MenuCategoryId = catId Select mcat.MinimumAgeVerification).FirstOrDefault()
                    ' ================================================================================================================
                    ' Age Verifications
                    ' ================================================================================================================
                    If CurrentOrderInfo.AgeVerificationLog.AgeVerified < AgeVerified Then
                        ' The selection stops here, so the category name, grid size and menu are
                        ' not changed until verification succeeds.
                        ShowAgeVerification(AgeVerified)
                        Return
                    Else
                        ' No age verification required or customer previously verified as needed (for this selection)
                        SelectedMenuCategoryName = (From mcat In MenuCategories Where mcat.MenuCategoryId = catId Select mcat.MenuCategoryName).DefaultIfEmpty("-").FirstOrDefault()
                        BarRecipiesVisible = False

                        WeakReferenceMessenger.Default.Send(New MessengerOrderEntryScreen() With {
                        .MessageType = eMessengerOrderEntryScreen.CategoryItemsChanged
                    })

                        ' The column count comes from the category's VisibleColumns value, and 3
                        ' is used when that value is missing or zero.
                        Dim categoryRowCount As Integer = (From mcat In MenuCategories Where mcat.MenuCategoryId = SelectedMenuCategoryId Select mcat.VisibleColumns).FirstOrDefault().GetValueOrDefault()
                        MenuItemsVisibleColumns = If(categoryRowCount > 0, categoryRowCount, 3)


                        ' The row count comes from VisibleRows, and 4 is used when that value is
                        ' missing or zero.
                        Dim categoryColumnCount As Integer = (From mcat In MenuCategories Where mcat.MenuCategoryId = SelectedMenuCategoryId Select mcat.VisibleRows).FirstOrDefault().GetValueOrDefault()
                        MenuItemsVisibleRows = If(categoryColumnCount > 0, categoryColumnCount, 4)

                        ' A menu type other than regular or bar matches no case, so only the name
                        ' and grid size change.
                        Select Case menuTypeid
                            Case LormeTia.Enums.MenuTypeId.RegularMenu
                                ' The regular items are awaited before the visibility flags flip
                                ' and the page push is sent, so the list is filled when it is
                                ' shown.
                                Await GetRegularMenuSelected()
                                BarMenuVisible = False
                                RegularMenuVisible = True
                                WeakReferenceMessenger.Default.Send(New MessengerOrderEntryScreen() With {
                                .MessageType = eMessengerOrderEntryScreen.RegularMenuSelected
                            })

                                WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {
                                .PageType = XamarinPageType.itemListPage
                            })
                            Case LormeTia.Enums.MenuTypeId.BarMenu
                                GetBarMenuSelected()
                                BarMenuVisible = True
                                RegularMenuVisible = False
                                WeakReferenceMessenger.Default.Send(New MessengerOrderEntryScreen() With {
                                .MessageType = eMessengerOrderEntryScreen.BarMenuSelected
                            })

                                WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {
                                .PageType = XamarinPageType.barMenuPage
                            })
                        End Select
                    End If
                    ' This refresh runs for every positive menu type, but never after the early
                    ' return for age verification.
                    If displayQuantityInStockOnMenuItemButtons = True Then
                        Await DisplayRemainingQuantity()
                    End If
                End If


            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function
    End Class


End Namespace
