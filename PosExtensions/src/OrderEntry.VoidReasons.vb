' Reads, adds and edits rows of the VoidReasons table through SqlClient. Each method opens its own
' connection from ConnectionString.ConnString(False). On an exception, each method logs it to
' ErrorLog and returns a fallback instead of throwing: Nothing from the reader, 0 from the insert
' and False from the update. GetVoidReasons fills the VoidReason objects that the insert and
' update methods take.
Imports System.Data.SqlClient
Imports UtilitiesCore.UtilitiesCore
Imports SettingsHelpers
Imports PosExtensions.Common
Partial Public Class OrderEntry
    Public Shared Async Function GetVoidReasons(StoreId As String, IncludeHidden As Boolean) As Task(Of IEnumerable(Of LormeTia.VoidReason))

        Try

            Dim reasons As New List(Of LormeTia.VoidReason)

            Dim sql As String = ""
            ' Outside call-center mode, the enabled reasons of every store are listed. In
            ' call-center mode, only the given store's reasons are listed. Both queries leave out
            ' ids 9, 10 and 12 and sort by ButtonPosition.
            If StartupParameters.IsCallCenter = False Then
                sql = "Select * From VoidReasons " &
                              "Where (Disabled = 0) And (VoidReasonId <> 9) And (VoidReasonId <> 10) And (VoidReasonId <> 12) " &
                             "Order By ButtonPosition"
            Else
                sql = "Select * From VoidReasons " &
                             "Where (StoreId = @StoreId) And (Disabled = 0) And (VoidReasonId <> 9) And (VoidReasonId <> 10) And (VoidReasonId <> 12) " &
                             "Order By ButtonPosition"
            End If

            ' IncludeHidden replaces either query outright. It returns every row, including
            ' disabled ones, ids 9, 10 and 12, and all stores, with no Order By.
            If IncludeHidden = True Then
                sql = "Select * From VoidReasons"
            End If
            Using Conn As New SqlConnection(ConnectionString.ConnString(False))
                Conn.Open()
                Dim Cmd As New SqlCommand(sql, Conn)
                ' The parameter is added only when the chosen text has the placeholder. The
                ' unfiltered query and the non-call-center query have none. A null StoreId is sent
                ' as an empty string.
                If sql.Contains("@StoreId") Then Cmd.Parameters.AddWithValue("@StoreId", If(StoreId, String.Empty))
                Using rdr As SqlDataReader = Await Cmd.ExecuteReaderAsync()

                    Dim reason As LormeTia.VoidReason
                    While Await rdr.ReadAsync

                        reason = New LormeTia.VoidReason

                        ' Columns that fail the DbHelpers conversion get a fallback: id 0,
                        ' position 1, text "-" and Disabled False.
                        reason.VoidReasonId = DbHelpers.IntOrDefault(
                            rdr("VoidReasonId"), 0)

                        reason.ButtonPosition = DbHelpers.IntOrDefault(
                            rdr("ButtonPosition"), 1)

                        reason.VoidReason1 = DbHelpers.StringOrDefault(
                            rdr("VoidReason"), "-")

                        reason.Disabled = DbHelpers.BoolOrDefault(
                            rdr("Disabled"), False)


                        reasons.Add(reason)

                    End While

                    Cmd.Dispose()
                    rdr.Close()
                    Conn.Close()
                    Conn.Dispose()
                End Using
            End Using


            Return reasons

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetVoidReasons))
            ' On failure, callers get Nothing rather than an empty list and must check for it.
            Return Nothing
        End Try


    End Function


    Public Shared Async Function InsertVoidReasonAndReturnId(voidReason As LormeTia.VoidReason) As Task(Of Integer)

        Try

            Dim sql As String = ""

            Dim VoidReasonId As Integer = 0

            sql = "Insert Into VoidReasons (ButtonPosition, VoidReason, Disabled) " &
                  "Values(@ButtonPosition, @VoidReason, @Disabled)"

            Using Conn0 As New SqlConnection(ConnectionString.ConnString(False))
                Conn0.Open()
                Using Cmd0 As New SqlCommand(sql, Conn0)
                    Cmd0.Parameters.AddWithValue("@ButtonPosition", voidReason.ButtonPosition)
                    Cmd0.Parameters.AddWithValue("@VoidReason", If(voidReason.VoidReason1, String.Empty))
                    ' In VB, CInt(True) is -1, so Math.Abs turns True into 1 and False into 0 for
                    ' the Disabled column.
                    Cmd0.Parameters.AddWithValue("@Disabled", Math.Abs(CInt(voidReason.Disabled)))
                    Await Cmd0.ExecuteNonQueryAsync()
                End Using
            End Using

            ' The new id is found by a second query on a fresh connection. It takes the highest
            ' VoidReasonId whose text equals the one just inserted. If several rows share that
            ' text, the one with the highest id is returned.
            sql = "Select Top 1 VoidReasonId From VoidReasons " &
                  "Where VoidReason = @VoidReason " &
                  "Order By VoidReasonId Desc "


            Using Conn1 As New SqlConnection(ConnectionString.ConnString(False))
                Conn1.Open()
                Dim Cmd1 As New SqlCommand(sql, Conn1)
                Cmd1.Parameters.AddWithValue("@VoidReason", If(voidReason.VoidReason1, String.Empty))

                Using rdr As SqlDataReader = Await Cmd1.ExecuteReaderAsync()

                    While Await rdr.ReadAsync

                        VoidReasonId = DbHelpers.IntOrDefault(
                            rdr("VoidReasonId"), 0)


                    End While

                    Cmd1.Dispose()
                    rdr.Close()
                    Conn1.Close()
                    Conn1.Dispose()
                End Using
            End Using

            ' The result stays 0 when the lookup reads no row. The Catch also returns 0, so
            ' callers cannot tell those two cases apart.
            Return VoidReasonId

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(InsertVoidReasonAndReturnId))
            Return 0
        End Try

    End Function

    Public Shared Async Function UpdateVoidReason(voidReason As LormeTia.VoidReason) As Task(Of Boolean)

        Try

            Dim sql As String = ""

            sql = "Update VoidReasons Set ButtonPosition = @ButtonPosition, " &
                  "VoidReason = @VoidReason, " &
                  "Disabled = @Disabled " &
                  "Where VoidReasonId = @VoidReasonId"

            Using Conn As New SqlConnection(ConnectionString.ConnString(False))
                Conn.Open()
                Using Cmd As New SqlCommand(sql, Conn)
                    Cmd.Parameters.AddWithValue("@ButtonPosition", voidReason.ButtonPosition)
                    Cmd.Parameters.AddWithValue("@VoidReason", If(voidReason.VoidReason1, String.Empty))
                    ' Disabled uses the same Math.Abs mapping as the insert: True is stored as 1.
                    Cmd.Parameters.AddWithValue("@Disabled", Math.Abs(CInt(voidReason.Disabled)))
                    Cmd.Parameters.AddWithValue("@VoidReasonId", voidReason.VoidReasonId)
                    Await Cmd.ExecuteNonQueryAsync()
                End Using
            End Using

            ' True is returned once the command runs, whether or not a row had that VoidReasonId.
            ' The affected-row count is not checked; False comes only from an exception.
            Return True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(UpdateVoidReason))
            Return False
        End Try


    End Function

End Class
