' Shared async data-access helpers for order entry, built on Entity Framework. Each method opens
' its own AppDBContext, runs one save or query, and disposes the context before returning.
' Exceptions are logged through WriteErrorLog and swallowed, so callers get 0 or Nothing rather
' than an exception.
Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers

Partial Public Class OrderEntry


#Region "Entity Framework"
#End Region

#Region "Bar Menu"

#Region "Update"
#End Region

#Region "Public Functions"
#End Region

#Region "Private Functions"

#End Region


    Public Shared Async Function SaveBarMenuSpecial(barMenuSpecial As BarMenuSpecial) As Task(Of Integer)
        Try
            Using dbc As New AppDBContext()


                ' A SpecialPriceId of 0 marks a new row to insert; any other id attaches the
                ' entity as Modified, so its columns are written as an update.
                If barMenuSpecial.SpecialPriceId = 0 Then
                    dbc.BarMenuSpecials.Add(barMenuSpecial)
                Else
                    dbc.Entry(barMenuSpecial).State = EntityState.Modified
                End If
                Await dbc.SaveChangesAsync()
                Return barMenuSpecial.SpecialPriceId

            End Using
        Catch ex As Exception
            ex.WriteErrorLog
        End Try
        ' Reached only after a logged exception, so 0 here signals failure.
        Return 0
    End Function

    Public Shared Async Function BarMenuItems() As Task(Of IEnumerable(Of BarMenu))
        Try
            Using dbc As New AppDBContext()


                Return New List(Of BarMenu)(Await dbc.BarMenuItems.OrderBy(Function(x) x.BarMenuItem).ToListAsync())

            End Using
        Catch ex As Exception
            ex.WriteErrorLog
        End Try
        Return Nothing
    End Function


    Public Shared Async Function MenuCategoriesByMenuType(barMenu As Boolean) As Task(Of IEnumerable(Of MenuCategory))

        Try
            Using dbc As New AppDBContext()


                ' True selects categories with MenuTypeId 2, False those with 1; both exclude
                ' Visibility 1 and sort by name.
                If barMenu Then
                    Return New List(Of MenuCategory)(Await dbc.MenuCategories.Where(Function(x) x.MenuTypeId = 2 AndAlso x.Visibility <> 1).OrderBy(Function(x) x.MenuCategoryName).ToListAsync())
                Else
                    Return New List(Of MenuCategory)(Await dbc.MenuCategories.Where(Function(x) x.MenuTypeId = 1 AndAlso x.Visibility <> 1).OrderBy(Function(x) x.MenuCategoryName).ToListAsync())
                End If


            End Using
        Catch ex As Exception
            ex.WriteErrorLog
        End Try
        Return Nothing


    End Function

#Region "Save Ticket"

#Region "Other Ticket Changes"


    Private Shared Async Function GetNewOrderIdEntityFramework(userId As Integer, posStationId As Integer) As Task(Of Integer)

        Try
            Using dbc As New AppDBContext()

                ' Picks the highest TicketId for this terminal and user; FirstOrDefaultAsync
                ' yields 0 when no ticket matches.
                Return Await dbc.Tickets.Where(Function(x) x.TerminalId = posStationId And x.UserId = userId).OrderByDescending(Function(x) x.TicketId).Select(Function(x) x.TicketId).FirstOrDefaultAsync()

            End Using
        Catch ex As Exception
            ex.WriteErrorLog
        End Try
        ' Nothing converts to 0 for an Integer, so a failure looks the same as finding no ticket.
        Return Nothing


    End Function

#End Region

#End Region

#End Region


#Region "Public Functions"

#End Region

#Region "Internal Functions"
#End Region

#Region "Private Functions"

#End Region

End Class
