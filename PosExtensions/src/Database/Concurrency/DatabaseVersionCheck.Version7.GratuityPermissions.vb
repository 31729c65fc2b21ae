' Adds columns to DeliveryZones, GiftCards, Permissions and OrderTypes. Each step adds the column,
' sets a default value and then fills in the existing rows. The last three steps first check
' whether the column exists and copy values from an older column; the first two steps do not
' check. Every step logs exceptions through WriteErrorLog instead of rethrowing them.
Imports PosExtensions.Hardware.Menu
Imports SettingsHelpers.ErrorLog

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck


    Private Async Function AddFreeDeliveryChargeField() As Task

        Try
            ' The update below needs the column to exist, so the add comes first; an exception
            ' here skips the default and the update for this step.
            Await AddDoubleColumn("DeliveryZones", "FreeLimit")

            Await AddIntegerFieldDefaultValue("DeliveryZones", "FreeLimit", 0)

            ' Sets every existing zone to 0, the same value given as the default.
            Await mAdo.SqlExecuteAsync("Update DeliveryZones Set FreeLimit = 0")

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Function


    Private Async Function AddGiftCardTypeIdField() As Task

        Try
            Await AddIntegerField("GiftCards", "GiftCardTypeId")

            Await AddIntegerFieldDefaultValue("GiftCards", "GiftCardTypeId", 3)

            ' Every existing gift card gets type 3, matching the default set just above.
            Await mAdo.SqlExecuteAsync("Update GiftCards Set GiftCardTypeId = 3")

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function AddGratuityAdjustPermissions() As Task

        Try

            ' This check means a database that already has the column skips the step, so running
            ' it again keeps the permission values already in place.
            Dim exists = Await DatabaseHelpers.ColumnExists("Permissions", "AllowCreditCardGratuityAdjust")

            If exists = False Then

                Await AddBooleanField("Permissions", "AllowCreditCardGratuityAdjust")

                Await AddIntegerFieldDefaultValue("Permissions", "AllowCreditCardGratuityAdjust", 0)

                ' Each row's new permission starts out equal to its AllowCreditCardGratuity value;
                ' rows that don't supply a value take the default of 0.
                Await mAdo.SqlExecuteAsync("Update Permissions Set AllowCreditCardGratuityAdjust = [AllowCreditCardGratuity]")

            End If

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Function


    Private Async Function AddGratuityOtherUsersPermissions() As Task

        Try

            Dim exists = Await DatabaseHelpers.ColumnExists("Permissions", "AllowCreditCardGratuityOtherUsers")

            If exists = False Then

                Await AddBooleanField("Permissions", "AllowCreditCardGratuityOtherUsers")

                Await AddIntegerFieldDefaultValue("Permissions", "AllowCreditCardGratuityOtherUsers", 0)

                Await mAdo.SqlExecuteAsync("Update Permissions Set AllowCreditCardGratuityOtherUsers = [AllowCreditCardGratuity]")

            End If

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function AddGuestSelectField() As Task

        Try

            Dim exists = Await DatabaseHelpers.ColumnExists("OrderTypes", "GuestAssignmentEnabled")

            If exists = False Then

                Await AddBooleanField("OrderTypes", "GuestAssignmentEnabled")

                Await AddIntegerFieldDefaultValue("OrderTypes", "GuestAssignmentEnabled", 1)

                ' Existing order types keep their ShowGuestSelect setting, while the default of 1
                ' covers rows that don't supply a value.
                Await mAdo.SqlExecuteAsync("Update OrderTypes Set [GuestAssignmentEnabled] = [ShowGuestSelect]")

            End If

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Function


End Class
End Namespace
