' Reads and inserts menu setup rows: one lookup runs raw SQL through SqlClient, the rest go
' through the Entity Framework context AppDBContext. Each method opens and disposes its own
' connection or context, so no state is kept between calls. Each insert method adds one entity,
' saves it and returns its key. On any exception the methods log the error and return 0 or an
' empty list instead of throwing, so callers must check for those values.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports PosExtensions.Common

Partial Public Class OrderEntry

#Region "Methods"

    ''' <summary>
    ''' Returns the largest OptionalGroupId, because the query sorts descending and takes one row.
    ''' For example, ids 3, 7 and 12 give 12. An empty table leaves the initial 0.
    ''' </summary>
    Public Shared Async Function GetFirstOptionalGroupId() As Task(Of Integer)
        Try
            Dim firstOptionalGroupId As Integer = 0
            Dim dr As SqlDataReader
            Dim query As String = "Select Top 1 OptionalGroupId From OptionalGroups Order By OptionalGroupId Desc"
            Using sqlConnection As SqlConnection = New SqlConnection(ConnString(False))
                sqlConnection.Open()
                Using sqlCommand As SqlCommand = New SqlCommand(query, sqlConnection)
                    dr = Await sqlCommand.ExecuteReaderAsync
                    Using dr
                        Do While Await dr.ReadAsync
                            firstOptionalGroupId = DbHelpers.IntOrDefault(dr("OptionalGroupId"), 0)
                        Loop
                        sqlCommand.Dispose()
                        dr.Close()
                        sqlConnection.Close()
                        sqlConnection.Dispose()
                        Return firstOptionalGroupId
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing converts to 0 for Integer, so a failure looks the same as an empty table.
            Return Nothing
        End Try
    End Function

    Public Shared Async Function GetPriceByWeightList() As Task(Of IEnumerable(Of PriceByWeightList))
        Try

            Dim priceByWeightList As New List(Of PriceByWeightList)

            Using db = New AppDBContext
                ' Only items flagged PriceByWeight are loaded. A null Price or multiplier becomes
                ' 0 through GetValueOrDefault.
                Dim query = Await db.RegularMenuItems.Where(Function(x) x.PriceByWeight = True).ToListAsync
                For Each item As RegularMenu In query
                    priceByWeightList.Add(New PriceByWeightList With {
                        .RegularItemId = item.RegularItemId,
                        .Price = item.Price.GetValueOrDefault,
                        .PriceByWeightSuffix = item.PriceByWeightSuffix,
                        .PriceByWeightMultiplier = item.PriceByWeightMultiplier.GetValueOrDefault})
                Next
            End Using

            ' The list is empty when no item is flagged. The catch also returns an empty list
            ' rather than Nothing.
            Return priceByWeightList

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of PriceByWeightList)
        End Try
    End Function

    Public Shared Async Function InsertMenuCategoryAndReturnId(ByVal menuCategory As MenuCategory) As task(Of integer)
        Try

            Using db = New AppDBContext()
                db.MenuCategories.Add(menuCategory)
                Await db.SaveChangesAsync
            End Using

            ' The id is read from the caller's object after the save, where Entity Framework sets
            ' a database-generated key. A 0 here means the insert failed.
            Return menuCategory.MenuCategoryId

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function InsertModifierAndReturnId(ByVal m As _Optional) As Task(Of Integer)
        Try
            Using db = New AppDBContext
                db.Optionals.Add(m)
                Await db.SaveChangesAsync
            End Using

            ' Same pattern: the key is read from the passed entity once SaveChangesAsync has
            ' completed.
            Return m.OptionalId

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async function InsertModifierGroupAndReturnId(optionalGroup as OptionalGroup) As task(of Integer)
        Try

            Using db = New AppDBContext
                db.OptionalGroups.Add(optionalGroup)
                await db.SaveChangesAsync
            End Using

            ' The caller's optionalGroup object now holds its generated id as well as receiving it
            ' as the result.
            Return optionalGroup.optionalGroupId

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            return 0
        End Try
    End Function

    Public Shared Async function InsertModifierLevelAndReturnId(optionalLevel as OptionalLevel) as task(of integer)
        Try

            Using db = New AppDBContext
                db.OptionalLevels.Add(optionalLevel)
                await db.SaveChangesAsync
            End Using
            ' Returns 0 only through the catch path, so 0 signals a failed insert.
            return optionalLevel.OptionalLevelId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            return 0
        End Try
    End Function

#End Region

End Class
