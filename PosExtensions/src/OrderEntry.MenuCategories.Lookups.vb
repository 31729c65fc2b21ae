' Reads menu-related lookups: revenue centers and a single menu category through the entity
' context, then a bar item's upcharge flag and label and a category name through hand-written SQL.
' Each method opens and disposes its own context or connection, so no state is shared and calls
' can happen in any order. Failures go to the error log and come back as a fallback value
' (Nothing, False, "" or "None") instead of an exception.
Imports LormeTia
Imports SettingsHelpers
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports PosExtensions.Common

Partial Public Class OrderEntry
    Public Shared Async Function RevenueCenters() As Task(Of IEnumerable(Of RevenueCenter))
        Try
            Using db As New AppDBContext
                ' The list is materialized while still inside Using, because the context is
                ' disposed as soon as the block exits.
                Return Await db.RevenueCenters.OrderBy(Function(x) x.RevenueCenter1).ToListAsync
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RevenueCenters")
            ' On failure callers get Nothing rather than an empty list, so they must check for it.
            Return Nothing

        End Try

    End Function

    Public Shared Async Function GetMenuCategory(id As Integer) As Task(Of MenuCategory)
        Try
            Using db As New AppDBContext
                ' When no category matches, FirstOrDefaultAsync returns Nothing, which is the same
                ' result as a logged failure.
                Return Await db.MenuCategories.Where(Function(x) x.MenuCategoryId = id).FirstOrDefaultAsync
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetMenuCategory")
            Return Nothing

        End Try

    End Function

    Public Shared Async Function BarUpchargeEnabledFromBarMenuItemId(barItemId As Integer, upchargeId As Integer) As Task(Of Boolean)
        Dim s As SqlConnection = Nothing
        Try
            Dim sd As SqlDataReader
            Dim sc As SqlCommand
            Dim temp As String = ""
            Dim hasUpcharge As String = ""
            ' upchargeId is concatenated into the column name, so 2 reads
            ' MenuCategories.Upcharge2. A number with no matching column makes the query fail, and
            ' the method returns False. Only barItemId is sent as a parameter.
            temp = "Select MenuCategories.Upcharge" & upchargeId & " As b From BarMenu Inner Join MenuCategories ON BarMenu.MenuCategoryId = MenuCategories.MenuCategoryId"
            temp += " Where BarMenu.BarItemId = @barItemId"
            s = New SqlConnection(ConnectionString.ConnString(False))
            s.Open()
            sc = New SqlCommand(temp, s)
            sc.Parameters.AddWithValue("@barItemId", barItemId)
            sd = Await sc.ExecuteReaderAsync
            ' If the join yields several rows, the last row's value is kept. With no rows, the
            ' value stays "".
            Do While Await sd.ReadAsync
                hasUpcharge = StringOrDefault(sd.Item("b"), "")
            Loop
            sc.Dispose()
            sd.Close()
            s.Close()
            s.Dispose()

            ' The String is converted to Boolean on return. "True" gives True, while "" or other
            ' non-Boolean text throws, is caught below and ends as False.
            Return hasUpcharge

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "BarUpchargeEnabledFromBarMenuItemId")
            Return False

        Finally
            ' This runs even on early exit. Disposing again after the explicit Dispose above is
            ' allowed for SqlConnection.
            If s IsNot Nothing Then s.Dispose()

        End Try
    End Function

    Public Shared Async Function BarUpchargeNameFromBarMenuItemId(barItemId As Integer, upchargeId As Integer) As Task(Of String)
        Dim s As SqlConnection = Nothing
        Try
            Dim sd As SqlDataReader
            Dim sc As SqlCommand
            Dim temp As String = ""
            Dim upchargeName As String = ""
            ' This uses the same column-by-number scheme with a Desc suffix, so 3 reads
            ' Upcharge3Desc.
            temp = "Select MenuCategories.Upcharge" & upchargeId & "Desc As b From BarMenu Inner Join MenuCategories ON BarMenu.MenuCategoryId = MenuCategories.MenuCategoryId"
            temp += " Where BarMenu.BarItemId = @barItemId"
            s = New SqlConnection(ConnectionString.ConnString(False))
            s.Open()
            sc = New SqlCommand(temp, s)
            sc.Parameters.AddWithValue("@barItemId", barItemId)
            sd = Await sc.ExecuteReaderAsync
            Do While Await sd.ReadAsync
                upchargeName = StringOrDefault(sd.Item("b"), "")
            Loop
            sc.Dispose()
            sd.Close()
            s.Close()
            s.Dispose()

            Return upchargeName

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "BarUpchargeNameFromBarMenuItemId")
            ' Errors and missing rows both produce "".
            Return ""

        Finally
            If s IsNot Nothing Then s.Dispose()

        End Try
    End Function

    Public Shared Async Function MenuCategoryNameFromMenuCategoryId(menuCategoryId As Integer) As Task(Of String)
        Try
            Dim sd As SqlDataReader
            Dim sc As SqlCommand
            Dim s As SqlConnection
            Dim temp As String = ""
            ' "None" is returned both when no row matches and on error, while "NULL VALUE" is the
            ' fallback passed to StringOrDefault for a row that was found.
            Dim menuCategoryName As String = "None"

            temp = "Select MenuCategoryName From MenuCategories Where MenuCategoryId = @menuCategoryId"
            s = New SqlConnection(ConnectionString.ConnString(False))
            s.Open()
            sc = New SqlCommand(temp, s)
            sc.Parameters.AddWithValue("@menuCategoryId", menuCategoryId)
            sd = Await sc.ExecuteReaderAsync
            Do While Await sd.ReadAsync
                menuCategoryName = StringOrDefault(sd.Item("MenuCategoryName"), "NULL VALUE")
            Loop
            sc.Dispose()
            sd.Close()
            s.Close()
            s.Dispose()

            Return menuCategoryName

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "MenuCategoryNameFromMenuCategoryId")
            Return "None"

        End Try
    End Function
End Class
