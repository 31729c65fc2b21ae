' Version 7 upgrade steps that rewrite button captions, order types, shortcuts, setting categories
' and payment-method rows with SQL, mostly through mAdo.SqlExecuteAsync. Each Private Async
' Function is self-contained: it wraps its statements in one Try, and any exception goes to
' ErrorLog.WriteErrorLog and is swallowed. A failing statement therefore skips the rest of that
' step, while the caller continues. Only the settle-button step opens its own SqlConnection,
' because it must read a value before writing.
Imports System.Data.SqlClient
Imports PosExtensions.GoogleMaps.Dto
Imports PosExtensions.Schedulers.Utilities
Imports PosExtensions.Schedulers.ValueObjects
Imports SettingsHelpers
Imports PosExtensions.Utilities

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    ''' <summary>
    ''' Copies the Disable flag of ticket button 5 onto transaction button 1, which it renames NEW
    ''' DELIVERY, then upper-cases the captions of both button tables and the order type names.
    ''' </summary>
    Private Async Function RenameSettleButtonToDelivery() As Task
        Try
            ' If no row matches, b stays False and the new button is enabled; if several rows
            ' match, the last one read wins.
            Dim b As Boolean = False, sql As String = "Select [Disable] From uiTicketButtons Where ButtonId = 5"
            Using con As New SqlConnection(ConnectionString.ConnString(False))
                con.Open()
                Using cmd As New SqlCommand(sql, con)
                    Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync
                        While Await dr.ReadAsync
                            b = CBool(dr("Disable"))
                        End While

                        cmd.Dispose()
                        dr.Close()
                        con.Close()
                        con.Dispose()
                    End Using
                End Using
            End Using

            ' In VB, CInt(True) is -1 and CInt(False) is 0, so Math.Abs turns the flag into 1 or 0
            ' for the SQL literal.
            sql = "Update UiTransactionButtons Set Description = 'NEW DELIVERY', ButtonCaption = 'NEW DELIVERY', Disable = " & Math.Abs(CInt(b)).ToString & " Where ButtonId = 1"
            Await mAdo.SqlExecuteAsync(sql)

            sql = "Update uiTicketButtons Set ButtonCaption = UCase([ButtonCaption])"
            ' The UCase statements go through SqlCaseFix before they are executed, unlike the
            ' plain statements in this file.
            Await mAdo.SqlExecuteAsync(SqlCaseFix(sql))

            sql = "Update UiTransactionButtons Set ButtonCaption = UCase([ButtonCaption])"
            Await mAdo.SqlExecuteAsync(SqlCaseFix(sql))

            sql = "Update OrderTypes Set [OrderType] = UCase([OrderType])"
            Await mAdo.SqlExecuteAsync(SqlCaseFix(sql))

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function RetailShortcutsUpdate() As Task
        Try
            ' Removes shortcuts that point at no item (RegularItemId 0) and any that are disabled.
            Await mAdo.SqlExecuteAsync("Delete From RetailShortcuts Where (RegularItemId = 0) or (Disable <> 0)")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Creates settings category 57 as its own parent, then reassigns the listed boolean, numeric
    ''' and string settings to it. If the insert throws, for example because the row already exists,
    ''' control jumps to Catch and no settings are moved.
    ''' </summary>
    Private Async Function MoveCustomerInfoScreenSettings() As Task
        Try
            'New menu items for Customer info screen and move settings
            Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsTypes(LocationSettingsTypeId, SettingTypeDesc, ParentCategoryId, IsSynced) " &
                                       "Values(57, 'Customer Information Screen', 57, 0)")

            'Move the settings for the customer info screen
            Dim bs As String() = {"CustomerInfoUserDefinedField1",
                                  "CustomerInfoUserDefinedField2",
                                  "CustomerInfoUserDefinedField3",
                                  "CustomerInfoCustomerImage",
                                  "CustomerInfoSignatureImage",
                                  "CustomerInfoOrdersButton",
                                  "CustomerInfoReorderButton",
                                  "CustomerInfoLoyaltyButton",
                                  "CustomerInfoRouteButton",
                                  "CustomerInfoMapButton",
                                  "CustomerInfoBlockButton",
                                  "CustomerInfoAddressLine2",
                                  "CustomerInfoAddressLine3",
                                  "CustomerInfoAddressNotes"}

            For Each key As String In bs
                ' Keys come from the fixed arrays above, and a key with no row simply updates
                ' nothing.
                Await mAdo.SqlExecuteAsync("Update LocationSettingsBoolean Set LocationSettingsTypeId = 57 Where SettingKey = '" & key & "'")
            Next

            Dim ns As String() = {"AutoCustomerLookupMinimumDigits",
                                  "OrderHistoryListLimit",
                                  "CustomerAccountLimit1",
                                  "CustomerAccountLimit2",
                                  "CustomerAccountLimit3",
                                  "CustomerAccountLimit4",
                                  "CustomerAccountExpires",
                                  "CustomerAccountPaymentOrderType"}

            For Each key As String In ns
                Await mAdo.SqlExecuteAsync("Update LocationSettingsNumeric Set LocationSettingsTypeId = 57 Where SettingKey = '" & key & "'")
            Next

            Dim ss As String() = {"CustomerInfoUserDefinedField1Label",
                                  "CustomerInfoUserDefinedField2Label",
                                  "CustomerInfoUserDefinedField3Label",
                                  "DefaultCustomerCity",
                                  "DefaultCustomerState",
                                  "DefaultCustomerPostalCode"}

            For Each key As String In ss
                Await mAdo.SqlExecuteAsync("Update LocationSettingsStrings Set LocationSettingsTypeId = 57 Where SettingKey = '" & key & "'")
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function UpdateLoyaltyCardPaymentMethod() As Task
        Try
            ' Renames transaction type 14 and sets its ShowSettle flag to 1.
            Await mAdo.SqlExecuteAsync("Update TransactionTypes Set TransactionType='LOYALTY CARD', Description='LOYALTY CARD', ShowSettle=1 Where TransactionTypeId = 14")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function UpdateManualCreditButtonSettingDescriptions() As Task
        Try
            ' The current CreditCardButton1 value is read before any update and given a trailing
            ' asterisk, so "VISA" becomes "VISA*" and an empty value becomes "*". Per the new
            ' description text, this marks the card type for auto-select.
            Dim auto As String = Await Utilities.MiscUtilities.GetString("CreditCardButton1", "") & "*"
            ' Rewrites the help text of CreditCardButton1 through CreditCardButton4 with the
            ' button number inserted.
            For i As Integer = 1 To 4
                Await mAdo.SqlExecuteAsync("Update LocationSettingsStrings Set Description = " &
                                           "'Text to appear on credit card button (" & i & ") when using a credit card terminal. " &
                                           "Set blank to hide or add an asterisk (*) prefix or suffix to auto-select this card type.' " &
                                           "Where SettingKey = 'CreditCardButton" & i & "'")
            Next

            ' Single quotes in the saved value are doubled so that it stays a valid SQL string
            ' literal.
            Await mAdo.SqlExecuteAsync("Update LocationSettingsStrings Set SettingValue = '" & auto.Replace("'", "''") & "' Where SettingKey = 'CreditCardButton1'")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
End Namespace
