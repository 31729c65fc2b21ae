' Reads, inserts and updates rows of the Combos table, and each shared method opens its own
' SqlConnection from the configured connection string. GetComboDefinitions maps every row into a
' Combo and derives time-of-day spans from the TimeOn and TimeOff columns. The insert method sends
' one batch that inserts a row and selects the new identity, then queries the table for that id.
' UpdateComboDefinition rewrites every column of the row matched by ComboID. Each method logs any
' exception and returns a fallback value instead of throwing.
Imports System.Data
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common.DbHelpers
Imports PosExtensions.Utilities.MiscUtilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Partial Public Class OrderEntry


    ''' <summary>
    ''' Returns combos sorted by Description, or Nothing if any step fails, so callers must handle a
    ''' null result as well as an empty list.
    ''' </summary>
    Public Shared Async Function GetComboDefinitions() As Task(Of IEnumerable(Of Combo))
        Try
            Dim strSql As String = String.Empty
            Dim Coms As New List(Of Combo)

            strSql = "Select * From Combos Order By Description"
            Using cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlCommand(DatabaseRoutines.CleanSql(strSql), cn)
                    Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync
                        Dim Com As Combo
                        While Await dr.ReadAsync
                            Com = New Combo
                            ' Each column goes through an OrDefault helper with the fallback
                            ' shown, so a null cell becomes 0, False, "COMBO" or Now instead of
                            ' raising.
                            Com.ComboID = IntOrDefault(dr("ComboID"), 0)
                            Com.Description = StringOrDefault(dr("Description"), "COMBO")
                            Com.Disable = BoolOrDefault(dr("Disable"), False)
                            Com.Price = DoubleOrDefault(dr("Price"), 0)
                            Com.Upsize = DoubleOrDefault(dr("Upsize"), 0)
                            Com.Expires = DateOrDefault(dr("Expires"), Now)
                            Com.TimeOn = DateOrDefault(dr("TimeOn"), Now)
                            ' Only the hour, minute and second are kept, so a TimeOn of 14:30:15
                            ' on any date becomes a span of 14:30:15. A null TimeOn falls back to
                            ' Now and so yields the current time of day.
                            Com.TimeSpanOn = New TimeSpan(Hour(Com.TimeOn.Value), Minute(Com.TimeOn.Value), Second(Com.TimeOn.Value))
                            Com.TimeOff = DateOrDefault(dr("TimeOff"), Now)
                            Com.TimeSpanOff = New TimeSpan(Hour(Com.TimeOff.Value), Minute(Com.TimeOff.Value), Second(Com.TimeOff.Value))
                            Com.Category1 = IntOrDefault(dr("Category1"), 0)
                            Com.Category2 = IntOrDefault(dr("Category2"), 0)
                            Com.Category3 = IntOrDefault(dr("Category3"), 0)
                            Com.Category4 = IntOrDefault(dr("Category4"), 0)
                            Com.Category5 = IntOrDefault(dr("Category5"), 0)
                            Coms.Add(Com)
                        End While
                        dr.Close()
                        cmd.Dispose()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
            End Using

            Return Coms

        Catch ex As Exception
            ' The exception is logged and swallowed, which leads to the Nothing return below.
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the new ComboID. If anything throws, it returns 0, because Nothing converts to 0 for
    ''' an Integer.
    ''' </summary>
    Public Shared Async Function InsertComboDefinitionAndReturnID(Combo As Combo) As Task(Of Integer)
        Try
            Dim strSql As String = String.Empty
            Dim intReturn As Integer = 0
            With Combo
                ' Len of Nothing is also 0 in Visual Basic, so a null Description is stored as "-"
                ' as well.
                If Len(.Description) = 0 Then .Description = "-"
                strSql = "Insert Into Combos (" &
                        "Description, " &
                        "Disable, " &
                        "Price, " &
                        "Upsize, " &
                        "Expires, " &
                        "TimeOn, " &
                        "TimeOff, " &
                        "Category1, " &
                        "Category2, " &
                        "Category3, " &
                        "Category4, " &
                        "Category5" &
                        ") Values("
                strSql &= "@Description, "
                ' CInt(True) is -1 in Visual Basic, so Math.Abs turns True into 1 and False into 0
                ' for the bit column.
                strSql &= Math.Abs(CInt(.Disable)).ToString & ", "
                ' Str always uses a period as the decimal separator and adds a leading space for
                ' non-negative values, so 4.5 becomes " 4.5", which SQL accepts as a number.
                strSql &= Str(.Price) & ", "
                strSql &= Str(.Upsize) & ", "
                ' Expires, TimeOn and TimeOff are read through .Value, so a missing value throws
                ' and the method ends in the Catch with 0.
                strSql &= "'" & MakeUSDateNoDateChar(.Expires.Value) & "', "
                strSql &= "'" & MakeUSDateNoDateChar(.TimeOn.Value) & "', "
                strSql &= "'" & MakeUSDateNoDateChar(.TimeOff.Value) & "', "
                strSql &= .Category1.ToString & ", "
                strSql &= .Category2.ToString & ", "
                strSql &= .Category3.ToString & ", "
                strSql &= .Category4.ToString & ", "
                strSql &= .Category5.ToString
                strSql &= ")"
                ' Because this SELECT runs in the same batch, SCOPE_IDENTITY gives the identity
                ' this insert created, and ExecuteScalarAsync reads that single value.
                strSql &= " Select Cast(SCOPE_IDENTITY() As Int)"
                Using cnInsert As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                    Await cnInsert.OpenAsync()
                    Using cmdInsert As New SqlCommand(strSql, cnInsert)
                        ' Left trims the text to 50 characters so it fits the declared
                        ' NVarChar(50) parameter.
                        cmdInsert.Parameters.Add("@Description", SqlDbType.NVarChar, 50).Value = Left(.Description, 50)
                        intReturn = IntOrDefault(Await cmdInsert.ExecuteScalarAsync(), 0)
                    End Using
                End Using
            End With
            ' The new id returned by the insert is read back from the table to confirm it.
            strSql = "Select Top 1 ComboID From Combos Where ComboID = @ComboID"
            Using cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlCommand(strSql, cn)
                    ' If no row has this id, the loop never runs and intReturn keeps the value the
                    ' insert returned.
                    cmd.Parameters.Add("@ComboID", SqlDbType.Int).Value = intReturn
                    Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync
                        While Await dr.ReadAsync
                            intReturn = IntOrDefault(dr("ComboID"), 0)
                        End While
                        cmd.Dispose()
                        dr.Close()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
            End Using
            Return intReturn
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns True once the UPDATE has run without an exception, even when no row has the given
    ''' ComboID. Returns False after logging an error.
    ''' </summary>
    Public Shared Async Function UpdateComboDefinition(Combo As Combo) As Task(Of Boolean)
        Try
            Dim strSql As String = String.Empty
            With Combo

                If Len(.Description) = 0 Then .Description = "-"
                ' Every column is overwritten, so the caller must pass a fully populated Combo,
                ' including non-null Expires, TimeOn and TimeOff.
                strSql = "Update Combos Set " &
                        "Description =" & "@Description, " &
                        "Disable=" & Math.Abs(CInt(.Disable)).ToString & ", " &
                        "Price=" & Str(.Price) & ", " &
                        "Upsize=" & Str(.Upsize) & ", " &
                        "Expires='" & MakeUSDateNoDateChar(.Expires.Value) & "', " &
                        "TimeOn='" & MakeUSDateNoDateChar(.TimeOn.Value) & "', " &
                        "TimeOff='" & MakeUSDateNoDateChar(.TimeOff.Value) & "', " &
                        "Category1=" & .Category1.ToString & ", " &
                        "Category2=" & .Category2.ToString & ", " &
                        "Category3=" & .Category3.ToString & ", " &
                        "Category4=" & .Category4.ToString & ", " &
                        "Category5=" & .Category5.ToString & " " &
                        "Where ComboID = " & .ComboID.ToString
                Using cnUpdate As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                    Await cnUpdate.OpenAsync()
                    Using cmdUpdate As New SqlCommand(strSql, cnUpdate)
                        ' Description is the only value sent as a parameter. It is cut to 50
                        ' characters, as in the insert.
                        cmdUpdate.Parameters.Add("@Description", SqlDbType.NVarChar, 50).Value = Left(.Description, 50)
                        Await cmdUpdate.ExecuteNonQueryAsync()
                    End Using
                End Using
            End With
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return False
    End Function

End Class
