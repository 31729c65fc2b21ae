' Reads and writes revenue centers and table status definitions for order entry. Revenue center
' reads and the id lookup after an insert use a parameterized SqlDataReader on a connection from
' ConnectionString.ConnString(False). Inserts and updates build SQL text with single quotes
' doubled and run it through mAdo.SqlExecuteAsync. Table status definitions are read through an
' Entity Framework AppDBContext. Each method catches exceptions, writes them to ErrorLog and
' returns a fallback value (Nothing, 0 or False) instead of throwing.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Common

Partial Public Class OrderEntry

    Public Shared Async Function GetRevenueCenters(Optional storeId As String = "") As Task(Of IEnumerable(Of RevenueCenter))
        Try
            Dim revObjList As New List(Of RevenueCenter)
            Dim sql As String

            ' In call-center mode only rows for the given store are returned; otherwise every row
            ' is returned and storeId is ignored.
            If StartupParameters.IsCallCenter() = False Then
                sql = "Select * From RevenueCenters Order By RevenueCenterId Asc"
            Else
                sql = "Select * From RevenueCenters Where (StoreId = @StoreId) Order By RevenueCenterId Asc"
            End If

            Dim myReader As SqlDataReader
            Using localConn As New SqlConnection(ConnectionString.ConnString(False))
                localConn.Open()
                Dim cmd6 As New SqlCommand(sql, localConn)
                ' The parameter is added in both branches and goes unused when the query has no
                ' @StoreId; a Nothing storeId is sent as an empty string.
                cmd6.Parameters.AddWithValue("@StoreId", If(storeId, String.Empty))
                myReader = Await cmd6.ExecuteReaderAsync()
                Using myReader
                    While Await myReader.ReadAsync()
                        Dim revObj As New RevenueCenter
                        revObj.RevenueCenterId = IntOrDefault(myReader("RevenueCenterId"), 0)
                        revObj.RevenueCenter1 = StringOrDefault(myReader("RevenueCenter"), 1)
                        revObjList.Add(revObj)
                    End While
                    cmd6.Dispose()
                    myReader.Close()
                    localConn.Close()
                    localConn.Dispose()
                End Using
            End Using
            Return revObjList
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure callers get Nothing rather than an empty list, so they must check for it
            ' before enumerating.
            Return Nothing
        End Try
    End Function

    Public Shared Async Function InsertRevenueCenterAndReturnID(RevenueCenter As RevenueCenter) As Task(Of Integer)
        Try
            Dim id As Integer = 0
            Dim sql As String = "Insert Into RevenueCenters (RevenueCenter) Values('"
            sql &= RevenueCenter.RevenueCenter1.ToString().Replace("'", "''")
            sql &= "')"
            Dim n = Await mAdo.SqlExecuteAsync(sql)
            ' The new row is found again by name, taking the highest RevenueCenterId with that
            ' name; if rows "Bar" with ids 3 and 7 both exist, 7 is returned.
            sql = "Select Top 1 RevenueCenterId From RevenueCenters Where RevenueCenter = @RevenueCenter Order By RevenueCenterId Desc "
            Dim myReader As SqlDataReader
            Using localConn As New SqlConnection(ConnectionString.ConnString(False))
                localConn.Open()
                Dim cmd6 As New SqlCommand(sql, localConn)
                cmd6.Parameters.AddWithValue("@RevenueCenter", If(RevenueCenter.RevenueCenter1, String.Empty))
                myReader = Await cmd6.ExecuteReaderAsync()
                Using myReader
                    ' Top 1 yields at most one row; if nothing matches, id stays 0, the same value
                    ' returned on an exception.
                    Do While Await myReader.ReadAsync()
                        id = IntOrDefault(myReader("RevenueCenterId"), 0)
                    Loop
                    cmd6.Dispose()
                    myReader.Close()
                    localConn.Close()
                    localConn.Dispose()
                End Using
            End Using
            Return id
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function UpdateRevenueCenter(revenueCenter As RevenueCenter) As Task(Of Boolean)
        Try
            ' Single quotes in the name are doubled so that a name like O'Brien's stays one string
            ' literal; the id is appended as a number.
            Dim strsql As String = "Update RevenueCenters Set RevenueCenter = '" & revenueCenter.RevenueCenter1.Replace("'", "''") & "' Where RevenueCenterId = " & revenueCenter.RevenueCenterId
            Dim n = Await mAdo.SqlExecuteAsync(strsql)
            ' True is returned whatever n holds, so an update that matches no row still reports
            ' success.
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function TableStatusDefinitions(includeDisabled As Boolean) As Task(Of IEnumerable(Of TableStatusDefinition))
        Try
            Using db = New AppDBContext
                If includeDisabled = False Then
                    ' Both branches sort by Position ascending; disabled rows are filtered out
                    ' only when includeDisabled is False.
                    Return Await db.TableStatusDefinitions.Where(Function(x) x.Disable = False).OrderBy(Function(x) x.Position).ToListAsync
                Else
                    Return Await db.TableStatusDefinitions.OrderBy(Function(x) x.Position).ToListAsync
                End If
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function UpdateTableStatusDefinition(tableStatusDefinition As TableStatusDefinition) As Task(Of Boolean)
        Try
            Dim strsql As String = String.Empty

            strsql = "Update TableStatusDefinitions Set " &
                    "Description='" & DatabaseRoutines.CleanSql(tableStatusDefinition.Description) & "', " &
                    "Disable=" & Math.Abs(CType(tableStatusDefinition.Disable, Integer)) & ", " &
                    "Color = '" & Replace(tableStatusDefinition.Color, "'", "''") & "', " &
                    "Position= " & tableStatusDefinition.Position &
                    " Where Id = " & tableStatusDefinition.Id

            Dim n = Await mAdo.SqlExecuteAsync(strsql)
            ' As with revenue centers, success here means only that no exception was thrown, not
            ' that a row with this Id existed.
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
