' Lists, renames and adds rows of the SpecialEvents table, and sets the special event on a
' BusinessDayLog row. Each table method opens its own connection from ConnString(False), while the
' BusinessDayLog update goes through mAdo.SqlExecuteAsync. The methods share no state. Any
' exception is written with WriteErrorLog under the method's name and turned into a plain result:
' Nothing, False or 0.
Imports SettingsHelpers
Imports DatabaseRoutines
Imports LormeTia
Imports PosExtensions.Common

Public Class ManagerSpecialEvents
    ''' <summary>
    ''' Returns events sorted by description. On any exception it returns Nothing rather than an
    ''' empty list, so callers must check for Nothing.
    ''' </summary>
    Public Shared Async Function SpecialEvents() As Task(Of IEnumerable(Of SpecialEvent))
        Try
            Dim thisR As SqlClient.SqlDataReader
            Dim sql As String = String.Empty
            Dim mList As New List(Of SpecialEvent)

            sql = "Select SpecialEventId, SpecialEventDescription From SpecialEvents Order By SpecialEventDescription Asc"

            Using mConn As New SqlClient.SqlConnection(ConnString(False))
                mConn.Open()

                Using thisCmd As New SqlClient.SqlCommand(sql, mConn)
                    thisR = Await thisCmd.ExecuteReaderAsync
                    Using thisR

                        While Await thisR.ReadAsync
                            ' Rows whose description comes back from StringOrDefault as an empty
                            ' string are skipped, so a blank-named event is never listed.
                            If DbHelpers.StringOrDefault(thisR("SpecialEventDescription"), String.Empty).Length > 0 Then
                                Dim mEvent As New SpecialEvent
                                ' The id is taken straight from the reader with no default, unlike
                                ' the description check above.
                                mEvent.SpecialEventId = thisR("SpecialEventId")
                                mEvent.SpecialEventDescription = thisR("SpecialEventDescription")
                                mList.Add(mEvent)
                            End If
                        End While

                        thisCmd.Dispose()
                        thisR.Close()
                        mConn.Close()
                        mConn.Dispose()
                    End Using
                End Using
            End Using

            Return mList
        Catch ex As Exception
            WriteErrorLog(ex, "SpecialEvents")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns True once the statement runs, even if no BusinessDayLog row has that LogId. It
    ''' returns False only when an exception is caught.
    ''' </summary>
    Public Shared Async Function UpdateEndOfDaySpecialEvent(endOfDay As EndOfDayInfo) As Task(Of Boolean)
        Try
            Dim Sql As String = String.Empty
            ' Both ids are joined into the SQL text as strings, e.g. SpecialEventId 3 and
            ' EndOfDayID 17 give "Update BusinessDayLog Set SpecialEventId = 3 Where LogId = 17".
            Sql = "Update BusinessDayLog Set SpecialEventId = " & endOfDay.SpecialEventId & " Where LogId = " & endOfDay.EndOfDayID
            Await mAdo.SqlExecuteAsync(Sql)
            Return True
        Catch ex As Exception
            WriteErrorLog(ex, "UpdateEndOfDaySpecialEvent")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True means the command ran without error; an id that matches no row still yields True.
    ''' </summary>
    Public Shared Async Function UpdateSpecialEvent(specialEvent As SpecialEvent) As Task(Of Boolean)
        Try
            Dim Sql As String = String.Empty

            Sql = "Update SpecialEvents Set SpecialEventDescription = @Description Where SpecialEventId = @SpecialEventId"

            Using mConn As New SqlClient.SqlConnection(ConnString(False))
                mConn.Open()

                Using thisCmd As New SqlClient.SqlCommand(Sql, mConn)
                    ' A null description makes ToString throw, which the Catch turns into a False
                    ' result.
                    thisCmd.Parameters.AddWithValue("@Description", specialEvent.SpecialEventDescription.ToString)
                    thisCmd.Parameters.AddWithValue("@SpecialEventId", specialEvent.SpecialEventId)
                    Await thisCmd.ExecuteNonQueryAsync()

                    thisCmd.Dispose()
                    mConn.Close()
                    mConn.Dispose()
                End Using
            End Using
            Return True
        Catch ex As Exception
            WriteErrorLog(ex, "UpdateSpecialEvent")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the identity of the inserted row, or 0 when the insert yields no id or anything
    ''' throws.
    ''' </summary>
    Public Shared Async Function InsertSpecialEventAndReturnId(specialEvent As SpecialEvent) As Task(Of Integer)
        Try
            Dim Sql As String = String.Empty
            Dim thisR As SqlClient.SqlDataReader
            Dim thisId As Integer = 0
            Sql = "Insert Into SpecialEvents (SpecialEventDescription) Values(@Description); Select Cast(SCOPE_IDENTITY() As Int)"

            Using insConn As New SqlClient.SqlConnection(ConnString(False))
                insConn.Open()

                Using insCmd As New SqlClient.SqlCommand(Sql, insConn)
                    insCmd.Parameters.AddWithValue("@Description", specialEvent.SpecialEventDescription.ToString)
                    ' SCOPE_IDENTITY returns the identity made by this insert in this batch;
                    ' IntOrDefault maps a null scalar to 0.
                    thisId = DbHelpers.IntOrDefault(Await insCmd.ExecuteScalarAsync(), 0)

                    insCmd.Dispose()
                    insConn.Close()
                    insConn.Dispose()
                End Using
            End Using

            ' The new row is found again by the id the insert returned and by its
            ' description.
            Sql = "Select Top 1 SpecialEventId From SpecialEvents Where SpecialEventId = @SpecialEventId And SpecialEventDescription = @Description Order By SpecialEventId Desc "

            ' If no row matches both the id and the description, the loop below never runs and
            ' thisId keeps the value from the insert.
            Using mConn As New SqlClient.SqlConnection(ConnString(False))
                mConn.Open()

                Using thisCmd As New SqlClient.SqlCommand(Sql, mConn)
                    thisCmd.Parameters.AddWithValue("@SpecialEventId", thisId)
                    thisCmd.Parameters.AddWithValue("@Description", specialEvent.SpecialEventDescription.ToString)
                    thisR = Await thisCmd.ExecuteReaderAsync
                    Using thisR

                        While Await thisR.ReadAsync
                            ' With Top 1 at most one row is read, so this assignment runs at most
                            ' once.
                            thisId = DbHelpers.IntOrDefault(thisR("SpecialEventId"), 0)
                        End While

                        thisCmd.Dispose()
                        thisR.Close()
                        mConn.Close()
                        mConn.Dispose()
                    End Using
                End Using
            End Using

            Return thisId
        Catch ex As Exception
            WriteErrorLog(ex, "InsertSpecialEventAndReturnId")
            Return 0
        End Try
    End Function
End Class
