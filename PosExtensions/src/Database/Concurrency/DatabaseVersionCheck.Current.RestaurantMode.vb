' Schema-upgrade steps for the restaurant-mode part of the database version check, plus a lookup
' of the highest image id. Each function catches its own exceptions and writes them to the error
' log, so a failing step does not stop the caller. Schema changes go through the shared
' AddIntegerField, AddIntegerFieldDefaultValue, TableExists and mAdo helpers. The reads open their
' own SqlConnection from ConnectionString.ConnString.
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

#Region " Optional Groups / Optionals "

    ''' <summary>
    ''' Returns the largest ImageId already in Images, not a new one. An empty table or any
    ''' exception yields 0. Top 1 with descending order means the loop reads at most one row.
    ''' </summary>
    Private Async Function NewImageId() As Task(Of Integer)
        Try
            Dim imageIdValue As Integer = 0
            Dim sql As String = "Select Top 1 ImageId From Images Order By ImageId Desc"
            Dim cn As New SqlClient.SqlConnection(ConnectionString.ConnString)
            cn.Open()
            Dim reader As SqlClient.SqlDataReader = Await New SqlClient.SqlCommand(sql, cn).ExecuteReaderAsync()
            While Await reader.ReadAsync()
                imageIdValue = Common.DbHelpers.IntOrDefault(reader("ImageId"), 0)
            End While
            reader.Close()
            cn.Close()
            cn.Dispose()
            Return imageIdValue
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

#End Region

#Region " Restaurant Mode "

    ''' <summary>
    ''' Adds Rows and Columns to OptionalGroups and ModifierGroupsVisibleRows to RegularMenu. It
    ''' then sizes each group's button grid from how many optionals the group has.
    ''' </summary>
    Private Async Function AddModifierRowColumnFields() As Task

        Try

            Dim sql As String
            Dim rows As Integer
            Dim columns As Integer

            Dim optionalGroupIdButtonCounts As New List(Of OptionalGroupIdButtonCount)

            Await AddIntegerField("OptionalGroups", "Rows")
            Await AddIntegerFieldDefaultValue("OptionalGroups", "Rows", 1)

            Await AddIntegerField("OptionalGroups", "Columns")
            Await AddIntegerFieldDefaultValue("OptionalGroups", "Columns", 5)

            Await AddIntegerField("RegularMenu", "ModifierGroupsVisibleRows")
            Await AddIntegerFieldDefaultValue("RegularMenu", "ModifierGroupsVisibleRows", 3)

            'Set modifier groups to have 1 row, and as many columns as needed to a total of 5 columns.
            sql = "Select OptionalGroups.OptionalGroupId, Count(Optionals.OptionalId) As CountOfOptionalId "
            ' The inner join leaves out groups that have no optionals, so the loop below never
            ' updates those groups.
            sql += "From OptionalGroups Inner Join Optionals On OptionalGroups.OptionalGroupId = Optionals.OptionalGroupId "
            sql += "Group By OptionalGroups.OptionalGroupId "

            Dim cn As New SqlClient.SqlConnection(ConnectionString.ConnString)
            cn.Open()
            Dim cmd As New SqlClient.SqlCommand(sql, cn)
            Dim reader As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
            While Await reader.ReadAsync
                Dim row As New OptionalGroupIdButtonCount
                row.OptionalGroupId = CInt(reader("OptionalGroupId"))
                row.ButtonCount = CInt(reader("CountOfOptionalId"))
                optionalGroupIdButtonCounts.Add(row)
            End While
            cmd.Dispose()
            reader.Close()
            cn.Close()
            cn.Dispose()

            ' Results are buffered in the list so that the reader and connection are closed before
            ' the per-group updates run through mAdo.
            For Each row As OptionalGroupIdButtonCount In optionalGroupIdButtonCounts
                ' Up to 5 buttons fit in one row with that many columns. More buttons use 2 rows,
                ' with ceiling(count/2) columns below 11 and 5 columns from 11 up. For example, 7
                ' buttons give 2 rows of 4, 10 give 2 rows of 5, and 14 are still set to 2 rows of
                ' 5.
                If row.ButtonCount <= 5 Then
                    rows = 1
                    columns = row.ButtonCount
                ElseIf row.ButtonCount > 5 Then
                    rows = 2
                    columns = CInt(If(row.ButtonCount < 11, Math.Ceiling(row.ButtonCount / rows), 5))
                Else
                    rows = 1
                    columns = row.ButtonCount
                End If
                sql = "Update OptionalGroups Set Rows = " & rows.ToString & ", Columns = " & columns.ToString &
                    " Where OptionalGroupId = " & row.OptionalGroupId.ToString
                Await mAdo.SqlExecuteAsync(sql)
            Next

            ' Every RegularMenu row is set to 3, including rows that existed before the field was
            ' added.
            sql = "Update RegularMenu Set ModifierGroupsVisibleRows = 3"
            Await mAdo.SqlExecuteAsync(sql)

            'Delete location settings that are not used.
            sql = "Delete From LocationSettingsNumeric Where SettingKey = 'ModifierGroupsVisibleRows'"
            Await mAdo.SqlExecuteAsync(sql)
            sql = "Delete From LocationSettingsNumeric Where SettingKey = 'ModifierItemsVisibleColumns'"
            Await mAdo.SqlExecuteAsync(sql)
            sql = "Delete From LocationSettingsNumeric Where SettingKey = 'ModifierItemsVisibleRows'"
            Await mAdo.SqlExecuteAsync(sql)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Creates Notes only when TableExists reports it missing, so repeated runs leave an existing
    ''' table and its data untouched. Hide defaults to 0 and TimeDateStamp to the insert time.
    ''' </summary>
    Private Async Function AddNotesTable() As Task

        Try

            If Not Await TableExists("Notes") Then
                Await mAdo.SqlExecuteAsync("Create Table Notes (NoteId INT IDENTITY PRIMARY KEY, Note NVarChar(100), TimeDateStamp SmallDateTime Default GetDate(), Hide Bit Default 0)")
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function AddNutritionInfoTable() As Task

        Try

            ' There is no existence check here, so when NutritionInfo already exists the Create
            ' fails and the error is only logged.
            Await mAdo.SqlExecuteAsync("Create Table NutritionInfo (ID INT IDENTITY PRIMARY KEY, Description NVarChar(50), Value NVarChar(50), ItemId Int, Position Int)")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

#End Region


End Class

End Namespace
