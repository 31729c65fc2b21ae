' Counts a user's permission mappings and tickets, and finds the permission of the user's open
' timesheet shift, each keyed by user id. Every function catches any exception, logs it with
' WriteErrorLog and returns 0, so a caller cannot tell a failure from a real zero.
' CurrentPermissionId falls back to DefaultUserPermissionId when the open shift yields no positive
' id.
Imports LormeTia
Imports System.Data.Entity
Imports System.Linq.Expressions
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports PosExtensions.Common
Imports System.Data.SqlClient


Partial Public Class _userAndPermissionsClasses

  Public Shared Async Function UserPermissionsCount(userId As Integer) As Task(Of Integer)
    Try
      Dim count As Integer

      Using ctx = New AppDBContext()

        ' Each PermissionMapping row of the user is one job, so a user with no jobs counts 0.
        count = Await ctx.PermissionMapping.Where(Function(x) x.UserId = userId).CountAsync()

      End Using

      Return count
    Catch ex As Exception
      WriteErrorLog(ex)
      Return 0
    End Try
  End Function

  Public Shared Async Function CurrentPermissionId(userId As Integer) As Task(Of Integer)
    Try

      Dim strQuery As String = String.Empty
      Dim permissionId As Integer = 0

      ' A null ShiftEnd marks a shift that is still in progress.
      strQuery = "Select PermissionId From TimeSheet Where ShiftEnd Is Null and UserId = @UserId"

      Dim dr As SqlDataReader = Nothing
      Dim sqlComm As SqlCommand
      Dim connection As New SqlConnection(ConnectionString.ConnString(False))
      connection.Open()
      sqlComm = New SqlCommand(strQuery, connection)
      sqlComm.Parameters.AddWithValue("@UserId", userId)
      dr = Await sqlComm.ExecuteReaderAsync()

      ' With several open shifts the loop overwrites permissionId on each row, so the last row
      ' read wins.
      While Await dr.ReadAsync()
        permissionId = PosExtensions.Common.DbHelpers.IntOrDefault(dr("PermissionId"), 0)
      End While

      sqlComm.Dispose()
      dr.Close()
      connection.Close()
      connection.Dispose()

      ' Covers no open shift as well as a stored id of zero or below; for example, no rows leave
      ' permissionId at 0 and the user's default is fetched instead.
      If permissionId <= 0 Then
        permissionId = (Await _userAndPermissionsClasses.DefaultUserPermissionId(userId))
      End If

      Return permissionId
    Catch ex As Exception
      WriteErrorLog(ex)
      Return 0
    End Try
  End Function

  Public Shared Async Function UserOpenOrdersCount(userId As Integer) As Task(Of Integer)
    Try
      Dim count As Integer

      Using ctx = New AppDBContext()
        ' Open means not voided, not archived and not yet settled; UserSettledOrdersCount uses the
        ' same filter with Settled flipped to True.
        count = Await ctx.Tickets.Where(Function(x) x.UserId = userId AndAlso x.Void = False AndAlso x.Archived = False AndAlso x.Settled = False).CountAsync()
      End Using

      Return count
    Catch ex As Exception
      WriteErrorLog(ex)
      Return 0
    End Try
  End Function

  Public Shared Async Function UserSettledOrdersCount(userId As Integer) As Task(Of Integer)
    Try
      Dim count As Integer

      Using ctx = New AppDBContext()
        count = Await ctx.Tickets.Where(Function(x) x.UserId = userId AndAlso x.Void = False AndAlso x.Archived = False AndAlso x.Settled = True).CountAsync()
      End Using

      Return count
    Catch ex As Exception
      WriteErrorLog(ex)
      Return 0
    End Try
  End Function


End Class
