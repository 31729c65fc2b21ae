' Loads bar and regular menu specials through the Entity Framework context, optionally filtered by
' item id, and fills each special's on and off time spans from its stored start and end times. It
' also reads a menu category's markup for one item with a parameterized SQL query. Each method
' opens and disposes its own context or connection, so they share no state and can be called in
' any order. Failures are logged and returned as Nothing or 0 instead of being thrown.
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports PosExtensions.Common
Imports System.Runtime
Imports System.Data.Entity
Imports LormeTia
Imports Microsoft.VisualBasic

Partial Public Class OrderEntry

    Public Shared Async Function BarMenuSpecialsById(barItemId As Integer) As Task(Of IEnumerable(Of BarMenuSpecial))
        Try
            Using dbx As New AppDBContext
                Dim specials As List(Of BarMenuSpecial)
                ' An id of 0 means no filter, so every bar special is returned.
                If barItemId = 0 Then
                    specials = New List(Of BarMenuSpecial)(Await dbx.BarMenuSpecials.ToListAsync)
                Else
                    specials = New List(Of BarMenuSpecial)(Await dbx.BarMenuSpecials.Where(Function(x) x.BarItemId = barItemId).ToListAsync)
                End If

                For Each obj In specials
                    ' Only the time of day is kept, so a StartTime converting to 1900-01-01
                    ' 17:30:00 gives a TimeSpanOn of 17:30:00, and the date part is dropped.
                    obj.TimeSpanOn = New TimeSpan(Hour(Convert.ToDateTime(obj.StartTime)), Minute(Convert.ToDateTime(obj.StartTime)), Second(Convert.ToDateTime(obj.StartTime)))
                    obj.TimeSpanOff = New TimeSpan(Hour(Convert.ToDateTime(obj.EndTime)), Minute(Convert.ToDateTime(obj.EndTime)), Second(Convert.ToDateTime(obj.EndTime)))

                Next

                ' The rows were fully loaded by ToListAsync, so the list stays usable after the
                ' context is disposed.
                Return specials
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Callers must tell this Nothing, which means failure, apart from an empty list, which
            ' means no matches.
            Return Nothing
        End Try

    End Function

    Public Shared Async Function RegularMenuSpecialsById(RegularItemId As Integer) As Task(Of IEnumerable(Of RegularMenuSpecial))
        Try
            Using dbx As New AppDBContext
                Dim specials As List(Of RegularMenuSpecial)
                ' As with bar specials, 0 returns every regular special.
                If RegularItemId = 0 Then
                    specials = New List(Of RegularMenuSpecial)(Await dbx.RegularMenuSpecials.ToListAsync)
                Else
                    specials = New List(Of RegularMenuSpecial)(Await dbx.RegularMenuSpecials.Where(Function(x) x.RegularItemId = RegularItemId).ToListAsync)
                End If

                For Each obj In specials
                    ' The time of day is taken exactly as for bar specials.
                    obj.TimeSpanOn = New TimeSpan(Hour(Convert.ToDateTime(obj.StartTime)), Minute(Convert.ToDateTime(obj.StartTime)), Second(Convert.ToDateTime(obj.StartTime)))
                    obj.TimeSpanOff = New TimeSpan(Hour(Convert.ToDateTime(obj.EndTime)), Minute(Convert.ToDateTime(obj.EndTime)), Second(Convert.ToDateTime(obj.EndTime)))

                Next

                Return specials

            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function


    Public Shared Async Function GetMenuCategoryMarkup(itemId As Integer, itemTypeId As Integer) As Task(Of Double)
        Try
            Dim theString = String.Empty
            Dim theMarkup As Double = 0
            ' Only 1 selects the regular menu join, and any other value, 0 included, queries the
            ' bar menu.
            If itemTypeId = 1 Then
                theString = "SELECT MenuCategories.Markup FROM MenuCategories INNER JOIN RegularMenu ON MenuCategories.MenuCategoryId = RegularMenu.MenuCategoryId WHERE RegularMenu.RegularItemId = @itemId"
            Else
                theString = "SELECT MenuCategories.Markup FROM MenuCategories INNER JOIN BarMenu ON MenuCategories.MenuCategoryId = BarMenu.MenuCategoryId WHERE BarMenu.BarItemId = @itemId"
            End If

            Using Connection As New SqlConnection(ConnectionString.ConnString(False))
                Await Connection.OpenAsync
                Using cmd As New SqlCommand(theString, Connection)
                    cmd.Parameters.AddWithValue("@itemId", itemId)
                    Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        If dr IsNot Nothing Then
                            ' When several rows match, the last row's markup wins, and no rows
                            ' leaves the result at 0.
                            Do While Await dr.ReadAsync
                                theMarkup = DbHelpers.DoubleOrDefault(dr("Markup"), 0)
                            Loop
                        End If
                    End Using
                End Using
            End Using

            Return theMarkup

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' A failure also returns 0, the same as an item with no category markup.
            Return 0
        End Try

    End Function

End Class
