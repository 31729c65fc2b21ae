' Stores, lists and edits the reasons offered when an item is removed, all kept in the
' RemovedItemReasons table. An insert writes the row and then reads its id back by the reason
' text. The list query changes with call-center mode and back-office use. An update rewrites one
' row by its id. Every method logs any exception and returns a fallback value instead of throwing:
' 0, Nothing or False.
Imports System
Imports System.Threading.Tasks

Imports System.Data.SqlClient
Imports SettingsHelpers

Partial Public Class OrderEntry

    Public Shared Async Function InsertRemovedItemReasonAndReturnID(RemovedItemReason As LormeTia.RemovedItemReason) As Task(Of Integer)
        Try
            Dim nIdItem As Integer = 0
            Dim sSql As String = "Insert Into RemovedItemReasons (ButtonPosition, RemovedItemReason, Disabled) Values("
            With RemovedItemReason
                sSql &= .ButtonPosition.ToString & ", "
                sSql &= "'" & DatabaseRoutines.CleanSql(.RemovedItemReason1) & "', "
                ' In VB, CInt(True) is -1, so Abs turns it into 1 and False into 0, which gives
                ' the 0/1 value the Disabled column is written with.
                sSql &= Math.Abs(CInt(.Disabled)).ToString
            End With
            sSql &= ")"
            Await mAdo.SqlExecuteAsync(sSql)
            ' The new id is found by matching the reason text, not returned by the insert. If
            ' several rows share that text, the highest id wins. If no row matches, the id stays
            ' 0.
            sSql = "Select Top 1 RemovedItemReasonId From RemovedItemReasons Where RemovedItemReason = '" & DatabaseRoutines.CleanSql(RemovedItemReason.RemovedItemReason1) & "' Order By RemovedItemReasonId Desc "
            Using oConn As New SqlConnection(ConnectionString.ConnString(False))
                oConn.Open()
                Using oComm As New SqlCommand(sSql, oConn)
                    Using oData As SqlDataReader = Await oComm.ExecuteReaderAsync
                        Do While Await oData.ReadAsync
                            nIdItem = PosExtensions.Common.DbHelpers.IntOrDefault(oData.Item("RemovedItemReasonId"))
                        Loop
                        oComm.Dispose()
                        oData.Close()
                        oConn.Close()
                        oConn.Dispose()
                    End Using
                End Using
            End Using
            Return nIdItem
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers get 0 both on an exception and when no row was found.
            Return 0
        End Try
    End Function


    Public Shared Async Function RemovedItemReasonsList(Optional StoreId As String = "", Optional IsBackOffice As Boolean = False) As Task(Of IEnumerable(Of LormeTia.RemovedItemReason))
        Try
            Dim lstReasons As New List(Of LormeTia.RemovedItemReason)
            Dim sSql As String
            ' At a store, only enabled reasons are listed, in button order. For back office, the
            ' Disabled filter is dropped and the sort changes to the reason text, giving "Select *
            ' From RemovedItemReasons Order By RemovedItemReason".
            If Not StartupParameters.IsCallCenter Then
                sSql = "Select * From RemovedItemReasons Where Disabled = 0 Order By ButtonPosition"
                If IsBackOffice Then
                    sSql = sSql.Replace(" Where Disabled = 0", String.Empty)
                    ' ButtonPosition appears only in the Order By clause, so this replace changes
                    ' only the sort column.
                    sSql = sSql.Replace("ButtonPosition", "RemovedItemReason")
                End If
            Else
                ' In call-center mode, rows are always limited to one store. Back office keeps
                ' that store filter and drops only the Disabled filter.
                sSql = "Select * From RemovedItemreasons Where (StoreId = @StoreId) And (Disabled = 0) Order By ButtonPosition"
                If IsBackOffice Then sSql = sSql.Replace(" And (Disabled = 0)", String.Empty)
            End If
            Dim oReader As SqlDataReader
            Using oConn As New SqlConnection(ConnectionString.ConnString(False))
                oConn.Open()
                Using oComm As New SqlCommand(sSql, oConn)
                    ' The parameter is added in both modes. A Nothing StoreId is sent as an empty
                    ' string.
                    oComm.Parameters.AddWithValue("@StoreId", If(StoreId, String.Empty))
                    oReader = Await oComm.ExecuteReaderAsync
                    Do While Await oReader.ReadAsync
                        ' A row whose reason text is null is skipped entirely.
                        If Not PosExtensions.Common.DbHelpers.IsDBNullStd(oReader("RemovedItemReason")) Then
                            Dim oReason As New LormeTia.RemovedItemReason
                            With oReason
                                .RemovedItemReasonId = oReader("RemovedItemReasonId")
                                .ButtonPosition = oReader("ButtonPosition")
                                .RemovedItemReason1 = oReader("RemovedItemReason")
                                ' Read from the row, so disabled rows returned to back office keep their state.
                                .Disabled = Not PosExtensions.Common.DbHelpers.IsDBNullStd(oReader("Disabled")) AndAlso CBool(oReader("Disabled"))
                                If StartupParameters.IsCallCenter Then
                                    .StoreId = PosExtensions.Common.DbHelpers.StringOrDefault(oReader("StoreId"))
                                Else
                                    ' Outside call-center mode, every reason reports StoreId 0.
                                    .StoreId = 0
                                End If
                            End With
                            lstReasons.Add(oReason)
                        End If
                    Loop
                    oComm.Dispose()
                    oReader.Close()
                    oConn.Close()
                    oConn.Dispose()
                End Using
            End Using
            Return lstReasons
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing signals an exception. An empty list means the query ran and returned no
            ' usable rows.
            Return Nothing
        End Try
    End Function

    Public Shared Async Function UpdateRemovedItemReason(RemovedItemReason As LormeTia.RemovedItemReason) As Task(Of Boolean)
        Try
            Dim sSql As String = "Update RemovedItemReasons Set ButtonPosition = " & RemovedItemReason.ButtonPosition.ToString & ", "
            sSql &= "RemovedItemReason='" & DatabaseRoutines.CleanSql(RemovedItemReason.RemovedItemReason1) & "', "
            sSql &= "Disabled=" & Math.Abs(CInt(RemovedItemReason.Disabled)).ToString & " "
            sSql &= "Where RemovedItemReasonId = " & RemovedItemReason.RemovedItemReasonId
            Await mAdo.SqlExecuteAsync(sSql)
            ' True means the statement ran without an exception, whether or not any row had that
            ' id.
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
