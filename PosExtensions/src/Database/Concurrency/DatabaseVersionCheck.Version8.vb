' Applies schema changes through the shared mAdo connection: it drops named constraints from
' BarOptionals and MenuCategories, creates the TextMessages table, and changes
' CustomerDetails.PhoneNumberType to an Int column. Each constraint is dropped only after
' ConstraintExists finds it, so a repeat run skips constraints that are already gone. Failures go
' to WriteErrorLog. Only the phone number change rethrows, which lets a caller tell when that step
' did not complete.
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function DropBarOptionalsConstraints() As Task
        ' The checks run in order, and the first exception from any check or drop ends the method,
        ' so the constraints after it stay in place for that run.
        Try
            If Await ConstraintExists("BarOptionals", "SSMA_CC$BarOptionals$dnButtonBackground$disallow_zero_length") Then
                Await DropConstraintByName("BarOptionals", "SSMA_CC$BarOptionals$dnButtonBackground$disallow_zero_length")
            End If

            If Await ConstraintExists("BarOptionals", "SSMA_CC$BarOptionals$dnButtonForeground$disallow_zero_length") Then
                Await DropConstraintByName("BarOptionals", "SSMA_CC$BarOptionals$dnButtonForeground$disallow_zero_length")
            End If

            If Await ConstraintExists("BarOptionals", "SSMA_CC$BarOptionals$dnButtonImagePathFill$disallow_zero_length") Then
                Await DropConstraintByName("BarOptionals", "SSMA_CC$BarOptionals$dnButtonImagePathFill$disallow_zero_length")
            End If

            If Await ConstraintExists("BarOptionals", "SSMA_CC$BarOptionals$Language2$disallow_zero_length") Then
                Await DropConstraintByName("BarOptionals", "SSMA_CC$BarOptionals$Language2$disallow_zero_length")
            End If

            If Await ConstraintExists("BarOptionals", "SSMA_CC$BarOptionals$PrepTextLanguage2$disallow_zero_length") Then
                Await DropConstraintByName("BarOptionals", "SSMA_CC$BarOptionals$PrepTextLanguage2$disallow_zero_length")
            End If

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function


    Private Async Function AddTextMessagesTable() As Task
        Try
            ' Nothing checks whether the table exists first. If TextMessages is already there, the
            ' statement fails and the error is logged and swallowed, leaving the existing table
            ' unchanged. New rows get IsSynced 0 and a fresh RowGuid from NewId() unless the
            ' insert supplies values.
            Await mAdo.SqlExecuteAsync(
                "Create Table TextMessages (TextMessageId Int Identity Primary Key, " &
                "Subject NVarChar(255), MessageBody NVarChar(255), EmailPhone NVarChar(255), " &
                "IsSms Bit, Sent Bit, ServerResponse NVarChar(255), TimeDateStamp DateTime2, " &
                "UserId Int, PosStationId Int, " &
                "StoreId NVarChar(36), IsSynced Bit Default 0, MerchantId NVarChar(36), " &
                "RowGuid UniqueIdentifier Default NewId())"
                )

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function


    Private Async Function DropMenuCategoriesConstraints() As Task
        ' Works like the BarOptionals step: the first failure stops the remaining drops.
        Try
            If Await ConstraintExists("MenuCategories", "SSMA_CC$MenuCategories$dnButtonBackground$disallow_zero_length") Then
                Await DropConstraintByName("MenuCategories", "SSMA_CC$MenuCategories$dnButtonBackground$disallow_zero_length")
            End If

            If Await ConstraintExists("MenuCategories", "SSMA_CC$MenuCategories$dnButtonForeground$disallow_zero_length") Then
                Await DropConstraintByName("MenuCategories", "SSMA_CC$MenuCategories$dnButtonForeground$disallow_zero_length")
            End If

            If Await ConstraintExists("MenuCategories", "SSMA_CC$MenuCategories$dnButtonImagePathFill$disallow_zero_length") Then
                Await DropConstraintByName("MenuCategories", "SSMA_CC$MenuCategories$dnButtonImagePathFill$disallow_zero_length")
            End If

            If Await ConstraintExists("MenuCategories", "SSMA_CC$MenuCategories$WebDescription$disallow_zero_length") Then
                Await DropConstraintByName("MenuCategories", "SSMA_CC$MenuCategories$WebDescription$disallow_zero_length")
            End If

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AlterPhoneNumberTypeField() As Task
        Try
            ' This call is given the column name rather than a constraint name. The drop has to
            ' come before the Alter Column, because a constraint that depends on the column can
            ' block a change to its type.
            Await DropConstraint("CustomerDetails", "PhoneNumberType")

            ' Every stored value must convert to Int. If one does not, the statement fails, the
            ' column keeps its old type and the error is logged and passed on to the caller.
            Await mAdo.SqlExecuteAsync("Alter Table CustomerDetails Alter Column PhoneNumberType Int")

        Catch ex As Exception
            WriteErrorLog(ex)
            ' Unlike the other steps, this one rethrows after logging, so the caller's await
            ' faults as well.
            Throw
        End Try
    End Function

End Class
End Namespace
