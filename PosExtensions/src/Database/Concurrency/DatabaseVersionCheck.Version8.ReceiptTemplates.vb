' Runs one set of database upgrade steps as private async methods on the partial
' DatabaseVersionCheck class. They create tables, seed rows, change columns and settings, and
' record the new version number. SQL goes through mAdo, except for one direct SqlClient connection
' that inserts binary data. Each method catches its own exception and writes it to ErrorLog, so no
' exception escapes them. AddReceiptTemplatesTable depends on the Images table and its logo row
' existing before it fetches an image id for the default template.
Imports PosExtensions.Database.Tables
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function UpdateRecallOpenPreAuthSetting() As Task
        Try
            ' If the first save throws, the second setting is never written.
            Await DatabaseRoutines.SaveBool("RecallScreenHideOpenPreAuths", True)
            Await DatabaseRoutines.SaveBool("DisableEndOfDayOpenPreauth", True)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddReceiptTemplatesTable() As Task
        Try

            Dim sql As String = String.Empty

            ' Images is created only when missing, but ReceiptTemplates below has no such check,
            ' so on a second run its Create Table throws and the outer Catch skips the template
            ' insert.
            If Await TableExists("Images") = False Then
                sql = "Create Table Images (ImageId Int Identity Primary Key, ImageCategoryId Int, Image VarBinary(Max), "
                sql &= "ImageName NVarChar(50), RowGuid UniqueIdentifier Default NewId(), IsSynced Bit Default 0, StoreId NVarChar(36))"
                Await mAdo.SqlExecuteAsync(sql)
            End If

            Await DropForeignKey("Images", "ImageCategoryId")

            ' The inner Try logs a failure to read the embedded logo or insert it, and template
            ' table creation still goes ahead.
            Try

                Dim imageBlob = ExtractResource("PosExtensions.receipt-logo.png")
                sql = "Insert Into Images(ImageCategoryId,Image,ImageName,IsSynced) "
                sql &= "Values(0, @Image,'Sample Receipt Logo', 0)"
                Using conn = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                    conn.Open()
                    Using cmd = New SqlClient.SqlCommand(sql, conn)
                        ' The logo bytes go in as a parameter, unlike the template text below,
                        ' which is concatenated into the SQL.
                        cmd.Parameters.AddWithValue("@Image", imageBlob)
                        cmd.ExecuteNonQuery()
                    End Using
                    conn.Close()
                End Using

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

            sql = "Create Table ReceiptTemplates (Id Int Identity Primary Key, "
            sql &= "Name NvarChar(100), Template NVarChar(Max), OrderItems NVarChar(Max), "
            sql &= "Payments NVarChar(Max), DiscountDetails NVarChar(Max), "
            sql &= "IsDefault Bit, StoreId NVarChar(36), IsSynced Bit Default 0,"
            sql &= "RowGuid UniqueIdentifier Default NewId())"

            Await mAdo.SqlExecuteAsync(sql)

            Dim newTemplate = ReceiptTemplate.DefaultTemplate(ReceiptTemplate.DefaultTemplateType.Receipt)
            ' The result replaces every "{{ImageId}}" in the receipt template. For example, if it
            ' returns 7, each placeholder becomes "7".
            Dim imageId = Await NewImageId()
            newTemplate = Microsoft.VisualBasic.Strings.Replace(newTemplate, "{{ImageId}}", imageId.ToString)
            Dim orderItemsTml = ReceiptTemplate.DefaultTemplate(ReceiptTemplate.DefaultTemplateType.OrderItems)
            Dim paymentsTml = ReceiptTemplate.DefaultTemplate(ReceiptTemplate.DefaultTemplateType.Payments)
            Dim discountDetailsIm = ReceiptTemplate.DefaultTemplate(ReceiptTemplate.DefaultTemplateType.DiscountDetails)

            sql = "Insert Into ReceiptTemplates (Name, Template, OrderItems, "
            sql &= "Payments, DiscountDetails, IsDefault, IsSynced) "
            ' Each template is placed inside an N'...' literal, so a single quote in any of them
            ' would end the literal early and make the statement fail. The row is saved with
            ' IsDefault 1 and IsSynced 1.
            sql &= "Values('Default Receipt Template', N'"
            sql &= newTemplate & "', N'"
            sql &= orderItemsTml & "', N'"
            sql &= paymentsTml & "', N'"
            sql &= discountDetailsIm
            sql &= "', 1, 1)"

            Await mAdo.SqlExecuteAsync(sql)


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddCreditCardXmlLog() As Task
        Try
            Await mAdo.SqlExecuteAsync("Create Table CreditCardsXmlLogs(TicketId Int, PosStationId Int, UserId Int, Xml NVarChar(Max), Direction Int, RowGuid UniqueIdentifier Not Null Default NewId(), DateTimeStamp DateTime2(7), IsSynced Bit Default 0, StoreId NVarChar(36) )")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function FixCreditCardRecordNumberFields() As Task
        Try
            ' The named constraints are dropped first because SQL Server refuses ALTER COLUMN on a
            ' column that a constraint depends on.
            Await DropConstraintByName("CreditCardTransactions", "SSMA_CC$CreditCardTransactions$MPAcqRefData$disallow_zero_length")
            Await DropConstraintByName("CreditCardTransactions", "SSMA_CC$CreditCardTransactions$MPRecordNo$disallow_zero_length")
            Await mAdo.SqlExecuteAsync("ALTER TABLE CreditCardTransactions ALTER COLUMN MPAcqRefData nvarchar(max)")
            Await mAdo.SqlExecuteAsync("ALTER TABLE CreditCardTransactions ALTER COLUMN MPRecordNo nvarchar(max)")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function UpdateDatabaseVersion(databaseVersion As Integer) As Task
        Try
            ' Only an existing DatabaseVersion row is updated. If that key is absent, the
            ' statement changes nothing and raises no error.
            Await mAdo.SqlExecuteAsync("Update LocationSettingsNumeric Set SettingValue = " & databaseVersion & " Where SettingKey = 'DatabaseVersion'")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
