' Holds schema upgrade steps for payment transaction types and price rules. They are built on the
' class's table, column and index helpers and its mAdo executor. Each step catches and logs its
' own exception and returns False instead of throwing, so statements that ran before a failure
' stay applied.
Imports PosExtensions.Database.DatabaseHelpers
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    ''' <summary>
    ''' Reshapes TransactionTypes in order: it drops the legacy columns, adds ButtonIcon and fills
    ''' it, then adds and initializes the custom-field columns.
    ''' </summary>
    Private Async Function AddCustomPaymentTypeFields() As Task(Of Boolean)
        Try
            ' The ImageId column cannot be dropped while this index references it, so the index
            ' must go first.
            Await DropIndex("TransactionTypes", "TransactionTypes$ImageId")  'Index has to be dropped for field to be deleted

            Await DropColumn("TransactionTypes", "Deduct")
            Await DropColumn("TransactionTypes", "ShowSettle")
            Await DropColumn("TransactionTypes", "ImageId")
            Await DropColumn("TransactionTypes", "ShowBankCheckPrompt")
            Await DropColumn("TransactionTypes", "ShowManualCreditCardPrompt")
            Await AddNVarCharFieldMax("TransactionTypes", "ButtonIcon")

            ' ButtonIcon must already exist at this point. The Boolean result is ignored, so a
            ' failed icon update does not stop the remaining column additions.
            Await UpdateTransactionTypeButtonIcons()

            Await AddBitColumn("TransactionTypes", "CurrencyFieldEnabled")
            Await AddNVarCharField("TransactionTypes", "CurrencyFieldDescription", 50)
            Await AddBitColumn("TransactionTypes", "TextFieldEnabled")
            Await AddNVarCharField("TransactionTypes", "TextFieldDescription", 50)
            Await AddBitColumn("TransactionTypes", "AddCurrencyFieldToTotal")
            Await AddBitColumn("TransactionTypes", "ButtonImageOnly")
            ' Every existing row gets 0 or '' explicitly, so all current types start with the
            ' custom fields disabled.
            Await mAdo.SqlExecuteAsync("Update TransactionTypes Set CurrencyFieldEnabled=0, CurrencyFieldDescription='', TextFieldEnabled=0, TextFieldDescription='', AddCurrencyFieldToTotal=0, ButtonImageOnly=0")
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Private Async Function UpdateTransactionTypeButtonIcons() As Task(Of Boolean)
        Try
            ' Each pass issues one UPDATE for TransactionTypeId = i, for ids 1 through 19. Rows
            ' outside that range are left untouched, and an id with no row simply updates nothing.
            For i As Integer = 1 To 19
                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set ButtonIcon = '" + Utilities.XamlPathConstants.XamlPathPaymentMethodButtonIcon(i) + "' Where TransactionTypeId = " & i)
            Next
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' RowGuid defaults to NewId() and IsSynced defaults to 0, so inserted rows get a unique guid
    ''' and start unsynced.
    ''' </summary>
    Private Async Function AddPriceRulesTable() As Task(Of Boolean)
        Try
            Dim sql = ""
            sql &= "Create Table PriceRules (Id Int Identity Primary Key, Description NVarChar(50), ItemId Int, ItemTypeId Int, "
            sql &= "Price Float, PriceMethod Int, Priority Int, IsEnabled Bit, LoyaltyCardRequired Bit, OrderTypeId Int, CustomerInfoRequired Bit, "
            sql &= "CustomerId Int, MinimumOrderTotal Float, DateRestrictions Bit, TimeRestrictions Bit, StartDate SmallDateTime, EndDate SmallDateTime, "
            sql &= "StartTime SmallDateTime, EndTime SmallDateTime, Day0 Bit, Day1 Bit, Day2 Bit, Day3 Bit, Day4 Bit, Day5 Bit, Day6 Bit, "
            sql &= "RowGuid UniqueIdentifier Default NewId(), IsSynced Bit Default 0, StoreId NVarChar(36)) "
            ' Any existing PriceRules table is dropped before it is created, so its rows are
            ' discarded each time this runs.
            If Await TableExists("PriceRules") Then Await DropTable("PriceRules")
            Await mAdo.SqlExecuteAsync(sql)
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
End Namespace
