' Reads and writes discounts and discount assignments for order entry. Entity Framework handles
' entity lookups and saves, while raw SqlClient readers fill dropdown lists and find guest
' numbers. Each method opens its own context or connection, so calls share no state and need no
' set order. Exceptions are logged through ErrorLog and turned into fallback results: Nothing for
' lookups, 0 for saved ids and 1 for the guest number.
Imports LormeTia
Imports SettingsHelpers
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports PosExtensions.Common


Partial Public Class OrderEntry

    ''' <summary>
    ''' Returns Nothing both when no assignment has the id and when the query throws, so a caller
    ''' cannot tell the two apart from the result.
    ''' </summary>
    Public Shared Async Function GetDiscountAssignment(DiscountAssignmentId As Integer) As Task(Of DiscountAssignment)

        Try
            Using db As New AppDBContext
                Return Await db.DiscountAssignments.Where(Function(x) x.DiscountAssignmentId = DiscountAssignmentId).FirstOrDefaultAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    Public Shared Async Function DiscountPropertyGridDropDown(MenuType As Integer, ItemType As Integer) As Task(Of IEnumerable(Of DescriptionIntegerValuePair))

        Try
            Dim SQL As String = String.Empty
            Dim ReturnItem As New List(Of DescriptionIntegerValuePair)
            ' MenuType 1 lists visible regular items when ItemType is 0, otherwise all visible
            ' categories; MenuType 3 lists visible bar items, otherwise only categories whose
            ' MenuTypeId is 2. Visibility = 2 filters every query.
            Select Case MenuType
                Case 1
                    If ItemType = 0 Then
                        SQL = "Select RegularItemId, ItemName From RegularMenu Where Visibility = 2 Order By ItemName"
                    Else
                        SQL = "Select MenuCategoryId, MenuCategoryName From MenuCategories Where Visibility = 2 Order By MenuCategoryName"
                    End If
                Case 3
                    If ItemType = 0 Then
                        SQL = "Select BarItemId, BarMenuItem From BarMenu Where Visibility = 2 Order By BarMenuItem"
                    Else
                        SQL = "Select MenuCategoryId, MenuCategoryName From MenuCategories Where MenuTypeId = 2 And Visibility = 2 Order By MenuCategoryName"
                    End If
            End Select
            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlCommand(SQL, cn)
                    Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync
                        While Await dr.ReadAsync
                            ' Column 0 is always the id and column 1 the display name, whichever
                            ' query ran; a null id becomes 0 and a null name becomes "-".
                            Dim Value As Integer = DbHelpers.IntOrDefault(dr(0), 0)
                            Dim Description As String = DbHelpers.StringOrDefault(dr(1), "-")
                            ReturnItem.Add(New DescriptionIntegerValuePair With {.Value = Value, .Description = Description})
                        End While
                        cmd.Dispose()
                        dr.Close()
                        cn.Close()
                        cn.Dispose()
                        Return ReturnItem
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Always inserts, even when the entity already carries an id. After SaveChangesAsync the
    ''' generated key is on the passed entity, so it is returned; 0 means the save failed.
    ''' </summary>
    Public Shared Async Function InsertDiscountAssignment(discountAssignment As DiscountAssignment) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                db.DiscountAssignments.Add(discountAssignment)
                Await db.SaveChangesAsync
                Return discountAssignment.DiscountAssignmentId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function MaximumGuestIdFromOrderIdEntityFramework(orderId As Integer) As Task(Of Integer)

        Try
            Dim GuestId As Integer = 1
            ' Ordering by GuestId descending and taking the top row gives the highest guest number
            ' on the ticket, e.g. rows with guests 1, 3 and 2 yield 3.
            Dim SQL As String = "Select Top 1 GuestId From TicketDetails Where TicketId = " & orderId & " Order By GuestId Desc"
            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Dim dr As SqlDataReader = Await New SqlCommand(DatabaseRoutines.CleanSql(SQL), cn).ExecuteReaderAsync
                While Await dr.ReadAsync
                    ' A null GuestId counts as guest 1, and a ticket with no rows keeps the
                    ' starting value of 1.
                    GuestId = DbHelpers.IntOrDefault(dr("GuestId"), 1)
                End While
                dr.Close()
                cn.Close()
                cn.Dispose()
            End Using
            Return GuestId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An error also yields 1, the same result as an empty ticket.
            Return 1
        End Try

    End Function

    Public Shared Async Function SaveDiscount(discount As Discount) As Task(Of Integer)

        Try
            Using db As New AppDBContext
                ' A positive id is treated as an existing row: marking it Modified updates every
                ' mapped column without reloading it. An id of 0 or less inserts, and the database
                ' key is then read back, e.g. 0 becomes the new identity after saving.
                If discount.DiscountId > 0 Then
                    db.Entry(discount).State = EntityState.Modified
                Else
                    db.Discounts.Add(discount)
                End If
                Await db.SaveChangesAsync
                Return discount.DiscountId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Follows the same update-or-insert rule as SaveDiscount, keyed on DiscountAssignmentId, and
    ''' returns 0 on any failure.
    ''' </summary>
    Public Shared Async Function SaveDiscountAssignment(discountAssignment As DiscountAssignment) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                If discountAssignment.DiscountAssignmentId > 0 Then
                    db.Entry(discountAssignment).State = EntityState.Modified
                Else
                    db.DiscountAssignments.Add(discountAssignment)
                End If
                Await db.SaveChangesAsync
                Return discountAssignment.DiscountAssignmentId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function
End Class
