' Reads discount settings from the database for order entry and back office, with each function
' opening and closing its own connection or context and sharing no state. The two front-end
' functions use ADO.NET readers over ConnString(False), while the back-office list goes through
' AppDBContext. On failure, both list functions log the error and return Nothing, but
' DiscountRequiredChoices logs and rethrows.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers

Partial Public Class OrderEntry

#Region "Frontend"
    ''' <summary>
    ''' Asynchronously retrieves a list of discount assignments based on the specified discount ID.
    ''' If a discount ID is provided, it filters the discount assignments by that ID.
    ''' </summary>
    ''' <param name="discountId">The ID of the discount to filter the assignments by. Defaults to 0.</param>
    ''' <returns>An enumerable list of discount assignments.</returns>
    Public Shared Async Function DiscountAssignmentsList(Optional discountId As Integer = Nothing) As Task(Of IEnumerable(Of DiscountAssignment))
        Try
            Dim AllDiscountAssignments = New List(Of DiscountAssignment)
            ' The trailing space lets the filter be appended directly: for discountId 5 the text
            ' becomes "... Where Amount Is Not Null And DiscountId = @DiscountId". Rows with a
            ' null Amount are never returned.
            Dim _Query = "Select * From DiscountAssignments Where Amount Is Not Null "
            ' The default of Nothing is 0 for an Integer, so 0 or any negative ID returns
            ' assignments for every discount.
            If discountId > 0 Then _Query += "And DiscountId = @DiscountId"

            Using conn As New SqlConnection(ConnString(False))
                conn.Open()
                Dim command As New SqlCommand(_Query, conn)
                ' The parameter is added under the same test that appended it to the query, so the
                ' query text and the parameter set always match.
                If discountId > 0 Then command.Parameters.Add("@DiscountId", SqlDbType.Int).Value = discountId
                Using dr = Await command.ExecuteReaderAsync
                    While Await dr.ReadAsync
                        Dim ada As New DiscountAssignment
                        With ada
                            .DiscountAssignmentId = dr("DiscountAssignmentID")
                            .DiscountId = dr("DiscountId")
                            .MenuType = dr("MenuType")
                            .ItemId = dr("ItemId")
                            .Qty = dr("Qty")
                            .Mandatory = dr("Mandatory")
                            .IncludeModifiers = dr("IncludeModifiers")
                            .ItemType = dr("ItemType")
                            .Amount = DbHelpers.DoubleOrDefault(dr("Amount"), 0)

                            ' Only in call-center mode is StoreId read from the row; otherwise
                            ' every assignment gets store 0.
                            If StartupParameters.IsCallCenter Then
                                .StoreId = DbHelpers.StringOrDefault(dr("StoreId"), String.Empty)
                            Else
                                .StoreId = 0
                            End If
                        End With
                        AllDiscountAssignments.Add(ada)
                    End While
                    command.Dispose()
                    dr.Close()
                    conn.Close()
                    conn.Dispose()
                    Return AllDiscountAssignments
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers must treat Nothing as a failure, as distinct from an empty list, which means
            ' no matching rows.
            Return Nothing
        End Try
    End Function

    Public Shared Async Function DiscountRequiredChoices(DiscountId As Integer) As Task(Of Integer)
        Try
            Dim RequiredChoices = 0
            Dim _Query = "Select RequiredChoices From Discounts " & "Where DiscountId = @DiscountId"
            Using conn As New SqlConnection(ConnString(False))
                conn.Open()
                Dim command As New SqlCommand(_Query, conn)
                command.Parameters.Add("@DiscountId", SqlDbType.Int).Value = DiscountId
                Dim dr = Await command.ExecuteReaderAsync
                ' If several rows matched, the last one read would win; if none match, the result
                ' stays 0.
                While Await dr.ReadAsync
                    RequiredChoices = DbHelpers.IntOrDefault(dr("RequiredChoices"), 0)
                End While
                command.Dispose()
                dr.Close()
                conn.Close()
                conn.Dispose()
            End Using
            Return RequiredChoices
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The error is passed on, so a failure is not taken for a discount needing no
            ' choices.
            Throw
        End Try
    End Function

#End Region

#Region "Back Office"

    Public Shared Async Function DiscountsListBackOffice() As Task(Of IEnumerable(Of Discount))
        Try
            Using context As AppDBContext = New AppDBContext()
                ' ToListAsync materializes the rows before the context is disposed by the Using
                ' block, so the returned list does not depend on the context.
                Return Await (From x In context.Discounts Order By x.DiscountName).ToListAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Unlike DiscountRequiredChoices, this function swallows the error, so Nothing signals
            ' a failure.
            Return Nothing
        End Try
    End Function
#End Region

End Class
