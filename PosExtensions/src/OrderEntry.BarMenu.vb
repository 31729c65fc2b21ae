' Loads bar menu items and bar specials through AppDBContext and prepares them for display. Items
' are sorted by name or by button position, depending on a setting. Each item then gets a display
' name, time-of-day spans, and copies of its button colours. Specials are optionally filtered by
' their Disable flag, and each one gets its price list from a separate SqlClient query. Errors are
' logged: the items method returns an empty list and the specials method returns Nothing.
Imports System.Data.Entity
Imports LormeTia
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities
Imports SettingsHelpers

Partial Public Class OrderEntry

    Public Shared Async Function BarMenuItemsList(Optional isBackOffice As Boolean = False, Optional skipBuiltInImages As Boolean = False) As Task(Of IEnumerable(Of BarMenu))

        Try

            Dim mBarMenu As List(Of BarMenu)

            Using db As New AppDBContext

                ' The setting defaults to False, so items are ordered by ButtonPosition unless it
                ' is turned on.
                If Await MiscUtilities.GetBool("OrderBarMenuItemsAlphabetically", False) Then
                    mBarMenu = Await db.BarMenuItems.OrderBy(Function(x) x.BarMenuItem).ToListAsync
                Else
                    mBarMenu = Await db.BarMenuItems.OrderBy(Function(x) x.ButtonPosition).ToListAsync
                End If

                For Each item In mBarMenu

                    item.ItemName = item.BarMenuItem
                    ' Only ItemName gets the "-" placeholder. BarMenuItem keeps its stored value.
                    If item.ItemName Is Nothing OrElse Len(item.ItemName) = 0 Then item.ItemName = "-"

                    ' Only the hour, minute and second of TimeOn are kept. For example, a TimeOn
                    ' of 17:30:00 on any date becomes a TimeSpan of 17:30:00.
                    item.TimeSpanOn = New TimeSpan(Hour(item.TimeOn), Minute(item.TimeOn), Second(item.TimeOn))
                    item.TimeSpanOff = New TimeSpan(Hour(item.TimeOff), Minute(item.TimeOff), Second(item.TimeOff))

                    ' The current colours are copied so the originals are still available if
                    ' dnButtonBackground or dnButtonForeground are changed later.
                    item.OriginaldnButtonBackground = item.dnButtonBackground
                    item.OriginaldnButtonForeground = item.dnButtonForeground

                Next

            End Using

            Return mBarMenu

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "BarMenuItemsList")
            Return New List(Of BarMenu)
        End Try

    End Function

    Public Shared Async Function BarMenuSpecialsList(includeDisabled As Boolean) As Task(Of IEnumerable(Of BarMenuSpecial))

        Try

            Dim mBarMenuSpecials As New List(Of BarMenuSpecial)

            Using db As New AppDBContext

                If includeDisabled Then

                    mBarMenuSpecials = Await db.BarMenuSpecials.ToListAsync

                Else

                    mBarMenuSpecials = Await db.BarMenuSpecials.Where(Function(x) x.Disable = False).ToListAsync

                End If

            End Using

            ' Prices are loaded after the context is disposed, with one database query per
            ' special. Ten specials mean ten extra round trips.
            For Each special In mBarMenuSpecials

                special.SpecialPrices = GetBarSpecialPrices(special.SpecialPriceId)

            Next

            Return mBarMenuSpecials

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "BarMenuSpecialsList")
            ' This returns Nothing, not an empty list, so callers must check for it.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the price amounts stored for a bar special, with an empty list on failure.
    ''' </summary>
    Private Shared Function GetBarSpecialPrices(specialPriceId As Integer) As List(Of Double)

        ' The list is declared outside the Try, so any amounts read before an exception are still
        ' returned.
        Dim prices As New List(Of Double)

        Try

            Using conn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                ' Every row with this SpecialPriceId adds one price. With no Order By, the order
                ' of the prices is whatever the database returns.
                Using cmd As New SqlClient.SqlCommand("Select Amount From BarMenuSpecials Where SpecialPriceId = @SpecialPriceId", conn)
                    cmd.Parameters.AddWithValue("@SpecialPriceId", specialPriceId)
                    Using reader = cmd.ExecuteReader()
                        While reader.Read()
                            ' The default of 0 passed to DoubleOrDefault is the value used when
                            ' Amount cannot be read as a number.
                            prices.Add(Common.DbHelpers.DoubleOrDefault(reader("Amount"), 0))
                        End While
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetBarSpecialPrices")
        End Try

        Return prices

    End Function

End Class
