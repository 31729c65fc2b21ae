Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Upgrade steps that bring an older database to the columns and tables the entities now
    ''' read. Each field helper skips a column that already exists, and every failure is only
    ''' logged, as in the other steps, so the upgrade goes on with the next one.
    ''' </summary>
    Private Async Function AddTakeoutNonTaxableMenuCategoryField() As Task
        Try
            Await AddBooleanField("MenuCategories", "TakeoutNonTaxable")
            Await mAdo.SqlExecuteAsync("Update MenuCategories Set TakeoutNonTaxable = 0 Where TakeoutNonTaxable Is Null")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' The print jobs and customer receipts that tablets leave for the station that prints them.
    ''' A table that already exists is kept with its rows.
    ''' </summary>
    Private Async Function AddTabletServerTicketTables() As Task
        Try
            If Not Await TableExists("TabletServerPrintJobs") Then
                Await mAdo.SqlExecuteAsync("Create Table TabletServerPrintJobs (Id Int Identity Primary Key, PrinterId Int, ReportText NVarChar(Max), " &
                                           "DocumentName NVarChar(100), IsPrinted Bit Default 0, TimeStamp DateTime Default GetDate())")
            End If
            If Not Await TableExists("TabletServerCustomerReceipts") Then
                Await mAdo.SqlExecuteAsync("Create Table TabletServerCustomerReceipts (TabletServerCustomerReceiptId Int Identity Primary Key, TicketId Int, " &
                                           "TimeDateStamp DateTime Default GetDate(), RowGuid UniqueIdentifier Default NewId(), IsSynced Bit Default 0, StoreId NVarChar(36))")
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' The printer a tablet's customer receipt goes to; a Float column, as the entity reads it.
    ''' </summary>
    Private Async Function AddTabletServerCustomerReceiptsPrinterIdField() As Task
        Try
            If Await DatabaseHelpers.ColumnExists("TabletServerCustomerReceipts", "PrinterId") Then Return
            Await mAdo.SqlExecuteAsync("Alter Table [TabletServerCustomerReceipts] Add PrinterId Float")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddTicketDetailsActualQtyField() As Task
        Try
            If Await DatabaseHelpers.ColumnExists("TicketDetails", "ActualQty") Then Return
            Await mAdo.SqlExecuteAsync("Alter Table [TicketDetails] Add ActualQty Float")
            ' Lines that exist already were ordered at their quantity.
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set ActualQty = Quantity")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddTicketDetailsGuestNameItemNotesFields() As Task
        Try
            Await AddNVarCharField("TicketDetails", "GuestName", 50)
            Await AddNVarCharFieldMax("TicketDetails", "ItemNotes")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' The users who voided, comped or combined an order.
    ''' </summary>
    Private Async Function AddUserIdAuditFields() As Task
        Try
            Await AddIntegerField("Tickets", "VoidUserId")
            Await AddIntegerField("Tickets", "CompUserId")
            Await AddIntegerField("Tickets", "CombineUserId")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddCreditCardTransactionsUserIdField() As Task
        Try
            Await AddIntegerField("CreditCardTransactions", "UserId")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddCreditCardCaptureField() As Task
        Try
            Await AddBooleanField("CreditCardTransactions", "Captured")
            Await mAdo.SqlExecuteAsync("Update CreditCardTransactions Set Captured = 0 Where Captured Is Null")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' The two encrypted card data strings kept with a transaction.
    ''' </summary>
    Private Async Function AddCreditCardEnryptedFields() As Task
        Try
            Await AddNVarCharFieldMax("CreditCardTransactions", "EncStr1")
            Await AddNVarCharFieldMax("CreditCardTransactions", "EncStr2")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddCommercialCreditCardFields() As Task
        Try
            Await AddBooleanField("CreditCardTransactions", "CommercialCard")
            Await AddNVarCharField("CreditCardTransactions", "CommercialCardType", 50)
            Await AddNVarCharField("CreditCardTransactions", "CustomerCode", 50)
            Await mAdo.SqlExecuteAsync("Update CreditCardTransactions Set CommercialCard = 0 Where CommercialCard Is Null")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddDelayOrderDateTimeField() As Task
        Try
            Await AddDateField("Tickets", "DelayOrderDateTime")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' The vector images that the buttons' dnImagePathId columns point at.
    ''' </summary>
    Private Async Function AddButtonXamlImagePathsTable() As Task
        Try
            If Await TableExists("dnImagePaths") Then Return
            Await mAdo.SqlExecuteAsync("Create Table dnImagePaths (dnImagePathId Int Identity Primary Key, ImagePathData NVarChar(Max))")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' The mail server settings left the location settings, as the Twilio ones did before.
    ''' </summary>
    Private Async Function DeleteSMTPSettings() As Task
        Try
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey Like 'SMTP%'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey Like 'SMTP%'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey Like 'SMTP%'")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
