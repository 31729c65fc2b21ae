Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers

Partial Public Class OrderEntry


    ''' <summary>
    ''' Used to get a list of company discounts
    ''' </summary>
    ''' <returns></returns>
    Public Shared Async Function GetDiscounts() As Task(Of IEnumerable(Of Discount))
        Try
            ' The list is awaited inside the Using block so the context is still open while the
            ' query runs.
            Using db As New AppDBContext
                ' Only discounts that are not disabled and not one-time, sorted by name.
                Return Await db.Discounts.Where(Function(x) Not x.Disable.Value AndAlso Not x.OneTime).OrderBy(Function(x) x.DiscountName).ToListAsync
            End Using
        Catch ex As Exception
            ' After logging, the function falls through and returns Nothing.
            ErrorLog.WriteErrorLog(ex, "GetDiscounts")
        End Try
    End Function


    ''' <summary>
    ''' Used to get a list of all discount assignments
    ''' </summary>
    ''' <returns></returns>
    Public Shared Async Function GetDiscountAssignments() As Task(Of IEnumerable(Of DiscountAssignment))
        Try
            Using db As New AppDBContext
                ' Loads every assignment without filtering.
                Return Await db.DiscountAssignments.ToListAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetDiscountAssignments")
            Return Nothing
        End Try
    End Function

End Class
