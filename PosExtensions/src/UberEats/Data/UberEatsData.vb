' Reads, repairs and saves the delivery integration settings kept in the POS settings store.
' GetUberEatsSettings loads each key, swaps in fixed values when a debugger is attached, and, when
' the integration is enabled, makes sure an active POS user and a payment method exist for it.
' When either is missing, UberEatsPermissionId and EmployeesEditor create the user, or
' UberEatsPaymentMethodId and AddUberEatsPaymentMethod find or create the "UBER EATS" transaction
' type. The new ids are saved back so later reads find them. SaveUberEatsSettings writes every
' field back under the same keys.
Imports System.Data.Entity
Imports PosExtensions.UberEats.Models
Imports PosExtensions.Utilities
Imports LormeTia
Imports SettingsHelpers

Namespace UberEats.Data
Partial Public Class UberEatsData

    Public Shared Async Function GetUberEatsSettings() As Task(Of UberEatsSettingsInfo)
        Try
            Using db As New AppDBContext()
                Dim settings As UberEatsSettingsInfo = New UberEatsSettingsInfo
                ' Under a debugger the enabled flag comes from the registry value
                ' "UberEatsEnabled" under "Development", and is true only when that value is "1".
                If Debugger.IsAttached Then
                    settings.UberEatsEnabled = RegistryHelpers.RegRead("Development", "UberEatsEnabled") = "1"
                Else
                    settings.UberEatsEnabled = Await MiscUtilities.GetBool("UberEatsEnabled", False)
                End If
                settings.UberEatsClientId = Await MiscUtilities.GetString("UberEatsClientId", "")
                settings.UberEatsClientSecret = Await MiscUtilities.GetString("UberEatsClientSecret", "")
                settings.UberEatsStoreId = Await MiscUtilities.GetString("UberEatsStoreId", "")

                ' A default of 0 is kept when no user has been stored yet. In that case the check
                ' below normally finds no matching user and creates one.
                settings.UberEatsPosUserId = Await MiscUtilities.GetNumeric("UberEatsPosUserId", 0) 'Represents the runtime user for the app
                ' The stored id is kept in a local so the lambda at the TransactionTypes check
                ' compares against it.
                Dim paymentMethodId = Await MiscUtilities.GetNumeric("UberEatsPaymentMethodId", 0)
                settings.UberEatsPaymentMethodId = paymentMethodId
                settings.UberEatsOrderTypeDeliveryByUber = Await MiscUtilities.GetNumeric("UberEatsOrderTypeDeliveryByUber", 0)
                settings.UberEatsOrderTypeDeliveryByMerchant = Await MiscUtilities.GetNumeric("UberEatsOrderTypeDeliveryByMerchant", 0)
                settings.UberEatsOrderTypeDineIn = Await MiscUtilities.GetNumeric("UberEatsOrderTypeDineIn", 0)
                settings.UberEatsOrderTypePickup = Await MiscUtilities.GetNumeric("UberEatsOrderTypePickup", 0)

                ' When a debugger is attached, the client id, secret and store id read above are
                ' always replaced by these fixed values.
                If Debugger.IsAttached And True Then
                    settings.UberEatsClientId = "YOUR_UBER_EATS_CLIENT_ID"
                    settings.UberEatsClientSecret = "YOUR_UBER_EATS_CLIENT_SECRET"
                    settings.UberEatsStoreId = "YOUR_UBER_EATS_STORE_ID"
                End If

                If settings.UberEatsEnabled Then

                    ' A user that exists but is disabled counts as missing, so a fresh employee is
                    ' created rather than the old one being re-enabled.
                    If Not db.Users.Any(Function(x) x.UserId = settings.UberEatsPosUserId AndAlso Not x.Disable.Value) Then

                        Dim result = Await UberEatsPermissionId()
                        ' If UberEatsPermissionId failed it returns 0, and AddNewEmployee is then
                        ' called with 0. Only a positive employee id is treated as success.
                        Dim employeeId = Await EmployeesEditor.AddNewEmployee(result)
                        If employeeId > 0 Then
                            ' The new user gets a login id equal to its user id and a fixed
                            ' display name. settings.UberEatsPosUserId and the stored setting are
                            ' updated only inside this branch.
                            Await mAdo.SqlExecuteAsync("Update Users Set LoginId = UserId, FirstName=N'UBER EATS', LastName=N'USER' Where UserId = " & employeeId)
                            settings.UberEatsPosUserId = employeeId
                            Await DatabaseRoutines.SaveNumeric("UberEatsPosUserId", employeeId)
                        End If
                    End If

                    ' Example: with no stored id the value is 0. If no transaction type has id 0,
                    ' the method is looked up by description, or added, and a positive result
                    ' replaces the setting.
                    If Not db.TransactionTypes.Any(Function(x) x.TransactionTypeId = paymentMethodId) Then
                        Dim result = Await UberEatsPaymentMethodId()
                        If result > 0 Then
                            settings.UberEatsPaymentMethodId = result
                            Await DatabaseRoutines.SaveNumeric("UberEatsPaymentMethodId", result)
                        End If
                    End If

                End If

                Return settings
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing

        End Try
    End Function

    Private Shared Async Function UberEatsPermissionId() As Task(Of Integer)
        Try
            Using db As New AppDBContext
                ' Finds the permission by its text. Only when none exists is a row inserted with
                ' raw SQL, and the permission returned by GetNewPermission supplies the id. A
                ' failure is logged and yields 0, the Integer default.
                Dim permission = db.Permissions.FirstOrDefault(Function(x) x.Permission1 = "UBER EATS")
                If permission IsNot Nothing Then
                    Return permission.PermissionId
                End If
                Await mAdo.SqlExecuteAsync("Insert Into Permissions (Permission) Values (N'UBER EATS')")
                permission = Await _userAndPermissionsClasses.GetNewPermission()
                Return permission.PermissionId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Shared Async Function UberEatsPaymentMethodId() As Task(Of Integer)
        Try
            Using db As New AppDBContext()

                ' Looking up by description first means a later call reuses an existing "UBER
                ' EATS" method instead of adding another one.
                Dim _paymentMethod = Await db.TransactionTypes _
                    .FirstOrDefaultAsync(Function(x) x.Description = "UBER EATS")

                If _paymentMethod IsNot Nothing Then Return _paymentMethod.TransactionTypeId

                Return Await AddUberEatsPaymentMethod()


            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds a "UBER EATS" transaction type with its drawer, currency and text fields turned off
    ''' and a new RowGuid. The id that SavePaymentMethod returns is passed back to the caller, and
    ''' any exception returns 0.
    ''' </summary>
    Private Shared Async Function AddUberEatsPaymentMethod() As Task(Of Integer)

        Try
            Dim paymentMethodInfo = New TransactionType() With {
                .Description = "UBER EATS",
                .TransactionType1 = "UBER EATS",
                .OpenDrawer = False,
                .RowGuid = Guid.NewGuid,
                .IsSynced = False,
                .Disable = False,
                .ButtonIcon =
"M0 2.8645v4.9972c0 1.8834 1.3315 3.1297 3.0835 3.1297a2.9652 2.9652 0 0 0 2.1502-.876v.7425H6.445V2.8645H5.223v4.9339c0 1.2642-.8696 2.1198-1.9954 2.122-1.1386-.0023-1.997-.834-1.997-2.122V2.8645zm7.3625 0v7.9934h1.163v-.7318a2.9915 2.9915 0 0 0 2.1177.876c1.714.048 3.1295-1.3283 3.1295-3.0429s-1.4155-3.091-3.1295-3.0429a2.9674 2.9674 0 0 0-2.107.876V2.8645zm9.8857 2.0561c-1.6752-.0074-3.0369 1.3492-3.0356 3.0245 0 1.7366 1.3732 3.0373 3.1537 3.0373a3.123 3.123 0 0 0 2.5578-1.2438l-.8495-.6177a2.0498 2.0498 0 0 1-1.7083.8585c-.9763.0126-1.8147-.6915-1.971-1.6553h4.818v-.379c0-1.734-1.254-3.0238-2.9638-3.0245zm6.1632.0667a1.5943 1.5943 0 0 0-1.376.7657v-.7186h-1.163v5.8235h1.1741V7.5465c0-.9023.5581-1.4847 1.3268-1.4847h.4949V4.9886c-.1576.0013-.3186-.0009-.4568-.0013zm-6.2034.944a1.844 1.844 0 0 1 1.8337 1.486H15.424a1.844 1.844 0 0 1 1.784-1.486zm-6.6589.0056c1.1223-.0084 2.0365.8992 2.0364 2.0215-.0026 1.1203-.914 2.0258-2.0343 2.021a2.0151 2.0151 0 0 1-1.4159-.5987A2.0152 2.0152 0 0 1 8.55 7.9592a2.0152 2.0152 0 0 1 .5838-1.422 2.0152 2.0152 0 0 1 1.4153-.6003zM0 12.9864v7.9716h5.7222v-1.3666H1.5458v-1.971h4.0647v-1.314H1.5458v-1.9556h4.1764v-1.3644zm14.5608.4097v1.6861h-1.1519v1.338h1.1545v3.143c0 .7927.5712 1.4209 1.6005 1.4209h1.6425L17.8 19.646h-1.1412c-.3482 0-.5714-.1509-.5714-.464v-2.7683H17.8v-1.3316h-1.7062v-1.686zm-5.2974 1.5275c-1.7348-.0103-3.141 1.4035-3.1214 3.1382.0196 1.7346 1.4575 3.1163 3.1915 3.0668a2.9915 2.9915 0 0 0 1.912-.6655v.532h1.5175v-5.9129h-1.509v.5257a3.0047 3.0047 0 0 0-1.9205-.6835c-.0244-.0007-.0492-.0006-.0701-.0008zm11.771.0077c-1.5855 0-2.7002.6437-2.7002 1.8854 0 .8607.6132 1.4213 1.936 1.695l1.4478.3286c.5694.1095.7224.2585.7224.4906 0 .3701-.438.6022-1.1279.6022-.876 0-1.3774-.1907-1.5723-.8477h-1.533c.219 1.2307 1.1563 2.05 3.0484 2.05h.0022c1.752 0 2.7422-.819 2.7422-1.9534 0-.8059-.5847-1.4084-1.8089-1.6668l-1.2943-.2605c-.7511-.1358-.988-.2738-.988-.5454 0-.357.3616-.5757 1.0295-.5757.7227 0 1.2527.1925 1.406.8473h1.5175c-.0854-1.2286-.9899-2.0497-2.8273-2.0497zM9.467 16.1815c1.0092.0096 1.8188.8369 1.8067 1.8461.0014 1.0046-.8198 1.816-1.8243 1.8025-1.0075-.0048-1.8203-.8256-1.8155-1.833.0048-1.0076.8255-1.8204 1.833-1.8156z",
                .CurrencyFieldEnabled = False,
                .CurrencyFieldDescription = String.Empty,
                .TextFieldEnabled = False,
                .TextFieldDescription = String.Empty,
                .AddCurrencyFieldToTotal = False,
                .ButtonImageOnly = False
                }

            Dim result = Await _settleScreenClasses.SavePaymentMethod(paymentMethodInfo)
            Return result


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0

        End Try
    End Function

    ''' <summary>
    ''' Each save runs in turn, so an exception partway through leaves the earlier keys written and
    ''' returns False. True means every call finished without throwing.
    ''' </summary>
    Public Shared Async Function SaveUberEatsSettings(settings As UberEatsSettingsInfo) As Task(Of Boolean)
        Try
            Dim cSettings As UberEatsSettingsInfo = settings

            Await DatabaseRoutines.SaveBool("UberEatsEnabled", cSettings.UberEatsEnabled)
            Await DatabaseRoutines.SaveString("UberEatsClientId", cSettings.UberEatsClientId)
            Await DatabaseRoutines.SaveString("UberEatsClientSecret", cSettings.UberEatsClientSecret)
            Await DatabaseRoutines.SaveString("UberEatsStoreId", cSettings.UberEatsStoreId)
            Await DatabaseRoutines.SaveNumeric("UberEatsPosUserId", cSettings.UberEatsPosUserId)
            Await DatabaseRoutines.SaveNumeric("UberEatsPaymentMethodId", cSettings.UberEatsPaymentMethodId)
            Await DatabaseRoutines.SaveNumeric("UberEatsPosUserId", cSettings.UberEatsPosUserId)
            Await DatabaseRoutines.SaveNumeric("UberEatsOrderTypeDeliveryByUber", cSettings.UberEatsOrderTypeDeliveryByUber)
            Await DatabaseRoutines.SaveNumeric("UberEatsOrderTypeDeliveryByMerchant", cSettings.UberEatsOrderTypeDeliveryByMerchant)
            Await DatabaseRoutines.SaveNumeric("UberEatsOrderTypeDineIn", cSettings.UberEatsOrderTypeDineIn)
            Await DatabaseRoutines.SaveNumeric("UberEatsOrderTypePickup", cSettings.UberEatsOrderTypePickup)

            ' This clears only the local reference; the caller's settings object is unchanged.
            cSettings = Nothing

            Return True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Returns 1 whenever the context is created. If construction throws, the empty Catch discards
    ''' the exception without logging and the function returns 0, the Integer default.
    ''' </summary>
    Public Shared Async Function UberEatsOrderCount() As Task(Of Integer)
        Try
            Using db As New AppDBContext()
                Return 1
            End Using
        Catch ex As Exception
        End Try
    End Function

End Class
End Namespace
