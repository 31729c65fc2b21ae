' Loads menu data for order entry: regular menu items through an Entity Framework context, and
' modifier assignments and modifier groups through SQL data readers. Each of the three shared
' async functions opens and disposes its own context or connection, so they share no state and can
' be called in any order. Exceptions are written to the error log. The item list then comes back
' empty, while the assignment and group functions return Nothing, so callers must handle both
' results.
Imports LormeTia
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports PosExtensions.Common

Partial Public Class OrderEntry
    ''' <summary>
    ''' On Android devices this returns an empty list without touching the database. Otherwise
    ''' back-office callers get every row, and other callers get only rows whose Visibility is not
    ''' 0.
    ''' </summary>
    Public Shared Async Function RegularMenuItemsList(Optional skipBuiltInImages As Boolean = False, Optional isBackOffice As Boolean = False) As Task(Of IEnumerable(Of RegularMenu))
        Try
            Dim allItems As List(Of RegularMenu)
            If StartupParameters.IsAndroidDevice Then
                Return New List(Of RegularMenu)
            Else
                Using context = New AppDBContext
                    If isBackOffice Then
                        allItems = Await context.RegularMenuItems.ToListAsync()
                    Else
                        allItems = Await context.RegularMenuItems.Where(Function(x) x.Visibility <> 0).ToListAsync()
                    End If
                End Using
            End If

            ' Each item is prepared after the context is disposed, so these changes are made only
            ' to the returned objects.
            For Each mItem In allItems
                Try
                    ' Only the time of day is kept. A TimeOn of 14:30:15 on any date becomes a
                    ' TimeSpan of 14:30:15, and a null TimeOn becomes 00:00:00 through
                    ' GetValueOrDefault.
                    mItem.TimeSpanOn = New TimeSpan(Hour(mItem.TimeOn.GetValueOrDefault), Minute(mItem.TimeOn.GetValueOrDefault), Second(mItem.TimeOn.GetValueOrDefault))
                    mItem.TimeSpanOff = New TimeSpan(Hour(mItem.TimeOff.GetValueOrDefault), Minute(mItem.TimeOff.GetValueOrDefault), Second(mItem.TimeOff.GetValueOrDefault))
                Catch ex As Exception
                End Try
                ' The loaded colors are kept in the Original fields, so later changes to the dn
                ' fields leave the loaded values available.
                mItem.OriginaldnButtonBackground = mItem.dnButtonBackground
                mItem.OriginaldnButtonForeground = mItem.dnButtonForeground
                ' WebImage is cleared on every returned item.
                mItem.WebImage = Nothing

            Next
            Return allItems
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of RegularMenu)
        End Try
    End Function

    ''' <summary>
    ''' Returns the assignment rows for one modifier group, joined to each item and its category and
    ''' sorted by category name and then item name. DisplayName joins the two names, so category
    ''' "Pizza" and item "Large" give "Pizza: Large".
    ''' </summary>
    Public Shared Async Function RegularMenuModifierAssignments(ByVal optionalGroupId As Integer) As Task(Of IEnumerable(Of MenuModifierMappingEditorInfo))
        Try
            Dim allAssignments = New List(Of MenuModifierMappingEditorInfo)
            Dim modAssignment As MenuModifierMappingEditorInfo
            Dim strSQL As String = "SELECT MenuOptionalAssignments.MenuOptionalMapId, MenuOptionalAssignments.Mandatory, MenuOptionalAssignments.RegularItemId, "
            strSQL += "MenuCategories.MenuCategoryName, RegularMenu.ItemName "
            strSQL += "FROM ((MenuOptionalAssignments INNER JOIN "
            strSQL += "RegularMenu ON MenuOptionalAssignments.RegularItemId = RegularMenu.RegularItemId) INNER JOIN "
            strSQL += "MenuCategories ON RegularMenu.MenuCategoryId = MenuCategories.MenuCategoryId) "
            strSQL += "Where MenuOptionalAssignments.OptionalGroupId = " & optionalGroupId
            strSQL += " ORDER BY MenuCategories.MenuCategoryName, RegularMenu.ItemName"

            Using myConn = New SqlConnection(ConnectionString.ConnString(False))
                myConn.Open()
                Dim cmd As SqlCommand
                Dim reader As SqlDataReader
                cmd = New SqlCommand(strSQL, myConn)
                reader = Await cmd.ExecuteReaderAsync
                Using reader
                    While Await reader.ReadAsync
                        modAssignment = New MenuModifierMappingEditorInfo
                        With modAssignment
                            .MenuCategoryName = StringOrDefault(reader("MenuCategoryName"))
                            .ItemName = StringOrDefault(reader("ItemName"))
                            ' MenuCategoryName and ItemName are set first because DisplayName is
                            ' built from them.
                            .DisplayName = .MenuCategoryName & ": " & .ItemName
                            .RegularItemId = IntOrDefault(reader("RegularItemId"))
                            .MenuOptionalMapID = IntOrDefault(reader("MenuOptionalMapID"))
                            .Mandatory = BoolOrDefault(reader("Mandatory"))
                        End With
                        allAssignments.Add(modAssignment)
                    End While
                    cmd.Dispose()
                    reader.Close()
                End Using
                myConn.Close()
                myConn.Dispose()
                Return allAssignments
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On any failure the caller gets Nothing, not an empty list.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' By default only groups with Disable = 0 are read, in no set order. Back-office callers get
    ''' all groups, disabled ones included, sorted by description.
    ''' </summary>
    Public Shared Async Function RegularMenuModifierGroups(Optional isBackOffice As Boolean = False) As Task(Of IEnumerable(Of OptionalGroup))
        Try
            Dim allGroups = New List(Of OptionalGroup)
            Dim modGroup As OptionalGroup
            Dim strSQL As String = "Select * From OptionalGroups Where Disable = 0"
            If isBackOffice Then
                ' The replacement depends on the WHERE text matching the literal above exactly. If
                ' that text changes, the filter stays in place and no ordering is added.
                strSQL = strSQL.Replace("Where Disable = 0", "Order By OptionalGroupDescription")
            End If

            Using myConn = New SqlConnection(ConnectionString.ConnString(False))
                myConn.Open()
                Dim cmd As SqlCommand
                Dim reader As SqlDataReader
                cmd = New SqlCommand(strSQL, myConn)
                reader = Await cmd.ExecuteReaderAsync
                Using reader
                    While Await reader.ReadAsync
                        modGroup = New OptionalGroup
                        With modGroup
                            .OptionalGroupId = IntOrDefault(reader("OptionalGroupId"))
                            ' OptionalGroupId has to be set before this line because the fallback
                            ' text uses it. For example, group 12 becomes "NULL 12".
                            .OptionalGroupDescription = StringOrDefault(reader("OptionalGroupDescription"), "NULL " & .OptionalGroupId.ToString)
                            ' Language2 falls back to the description already resolved on the line
                            ' above, so these two lines must stay in this order.
                            .Language2 = StringOrDefault(reader("Language2"), .OptionalGroupDescription)
                            .Disable = BoolOrDefault(reader("Disable"))
                            .Exclusive = BoolOrDefault(reader("Exclusive"))
                            .OptionalLevel1 = IntOrDefault(reader("OptionalLevel1"))
                            .OptionalLevel2 = IntOrDefault(reader("OptionalLevel2"))
                            .OptionalLevel3 = IntOrDefault(reader("OptionalLevel3"))
                            .OptionalLevel4 = IntOrDefault(reader("OptionalLevel4"))
                            .OptionalLevel5 = IntOrDefault(reader("OptionalLevel5"))
                            .Markup = DoubleOrDefault(reader("Markup"))
                            .OptionalType = IntOrDefault(reader("OptionalType"))
                            .IngredientsIncluded = IntOrDefault(reader("IngredientsIncluded"))
                            .IngredientsPrefix = StringOrDefault(reader("IngredientsPrefix"))
                            .MaximumAllowed = DoubleOrDefault(reader("MaximumAllowed"))
                            .PreventDuplicateModifierLevels = If(BoolOrDefault(reader("PreventDuplicateModifierLevels")), True, False)
                            .dnBackground = StringOrDefault(reader("dnBackground"), "DarkSlateGray")
                            .dnForeground = StringOrDefault(reader("dnForeground"), "White")
                            ' A missing value falls back to 1, and any value of zero or below is
                            ' then raised to 1. A value of 0 gives 1, -3 gives 1, and 4 stays 4.
                            Dim rowsInt = IntOrDefault(reader("Rows"), 1)
                            Dim columnsInt = IntOrDefault(reader("Columns"), 1)
                            .Rows = If(rowsInt > 0, rowsInt, 1)
                            .Columns = If(columnsInt > 0, columnsInt, 1)
                            ' StoreId is read from the row only in call-center mode. In every
                            ' other mode it is 0.
                            If StartupParameters.IsCallCenter Then
                                .StoreId = StringOrDefault(reader("StoreId"))
                            Else
                                .StoreId = 0
                            End If
                        End With
                        allGroups.Add(modGroup)
                    End While
                    cmd.Dispose()
                    reader.Close()
                End Using
                myConn.Close()
                myConn.Dispose()
                Return allGroups
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' As with assignments, a failure returns Nothing, so callers must check for it before
            ' enumerating.
            Return Nothing
        End Try

    End Function

End Class
