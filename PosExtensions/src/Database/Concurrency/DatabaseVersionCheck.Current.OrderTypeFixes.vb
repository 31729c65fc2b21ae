' Schema and data migration steps of the partial DatabaseVersionCheck class for order types,
' tickets and permissions. Each step awaits the shared helpers that add fields or drop
' constraints, then runs SQL through mAdo to fill in or correct existing rows. Every step catches
' its own exception and logs it with ErrorLog. All steps except AddChangeOrderTypePermission
' return True on success and False on failure.
Imports SettingsHelpers
Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
#Region "Current Version Changes"

    Private Async Function AddChangeOrderTypePermission() As Task
        Try

            Await AddBooleanField("Permissions", "AllowChangeOrderType")

            ' Every existing permission row gets 1, so the new column is switched on for all of
            ' them.
            Await mAdo.SqlExecuteAsync("Update Permissions Set AllowChangeOrderType = 1")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function DropBarPrepConstraints() As Task(Of Boolean)
        Try
            ' A failure here is logged and reported as False rather than thrown.
            Await DropConstraintsOnTable("BarPrep")
            Return True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False

        End Try
    End Function

    Private Async Function FixOrderTypeRemoteDisplayColors() As Task(Of Boolean)
        Try

            ' Constraints are dropped first so the two Alter Column statements can change the
            ' column types; the Update then overwrites every row's colors.
            Await DropConstraintsOnTable("OrderTypes")
            Await mAdo.SqlExecuteAsync("Alter Table OrderTypes Alter Column RemoteDisplayColor nvarchar(50)")
            Await mAdo.SqlExecuteAsync("Alter Table OrderTypes Alter Column RemoteDisplayTextColor nvarchar(50)")
            Await mAdo.SqlExecuteAsync("Update OrderTypes Set RemoteDisplayColor = 'DimGray', RemoteDisplayTextColor = 'White'")

            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Private Async Function FixOrderTypeSurchargeTypeInvalidValues() As Task(Of Boolean)
        Try

            ' Only values above 1 are reset; for example a stored 2 becomes 0, while 0, 1 and
            ' negatives stay as they are.
            Await mAdo.SqlExecuteAsync("Update OrderTypes Set SurchargeType = 0 Where SurchargeType > 1")

            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Private Async Function AddTicketsSplitUserIdField() As Task(Of Boolean)
        Try

            Await AddIntegerField("Tickets", "SplitUserId")

            ' Existing tickets copy their UserId into SplitUserId, so old rows get a value in the
            ' new column.
            Await mAdo.SqlExecuteAsync("Update Tickets Set SplitUserId = UserId")

            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Private Async Function AddManagerViewTotalsPermission() As Task(Of Boolean)
        Try

            Await AddBooleanField("Permissions", "AllowViewManagerScreenTotals")
            ' Only rows with PermissionId 32 or 33 get the new flag set to 1; all other rows keep
            ' whatever AddBooleanField left.
            Await mAdo.SqlExecuteAsync("Update Permissions Set AllowViewManagerScreenTotals = 1 Where PermissionId = 32 Or PermissionId = 33")

            Return True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

#End Region

End Class
End Namespace
