' Holds schema upgrade steps for older database versions as async methods on the partial
' DatabaseVersionCheck class, which change the schema through helper methods and SQL run with
' mAdo. Each step wraps its work in Try/Catch. If one statement fails, the error goes to ErrorLog,
' the rest of that step is skipped, and the caller sees no exception. Within a step the order
' matters: add the column, set its default, then fill in values for existing rows.
Imports SettingsHelpers

Namespace Database.Concurrency

    Partial Public Class DatabaseVersionCheck

#Region "Version 2.138.4"

#End Region

#Region "Version 2.138.1"

        Private Async Function AddFlowDirectionLanguageField() As Task

            Try

                ' This guard makes the step safe to rerun: if the column already exists, nothing
                ' runs again, including the updates, so values set later are kept.
                If Not Await DatabaseHelpers.ColumnExists("Languages", "IsRightToLeft") Then
                    Await AddBooleanField("Languages", "IsRightToLeft")
                    Await AddIntegerFieldDefaultValue("Languages", "IsRightToLeft", 0)
                    ' The default only applies to new inserts, so existing rows are set to 0 here
                    ' before the rows with LanguageID 8 and 17 are set to 1.
                    Await mAdo.SqlExecuteAsync("Update Languages Set IsRightToLeft = 0")
                    Await mAdo.SqlExecuteAsync("Update Languages Set IsRightToLeft = 1 Where (LanguageID = 8) Or (LanguageID = 17)")
                End If

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

#End Region

#Region "Version 2.137.1"

        Private Async Function AddGiftCardPermissionsFields() As Task

            Try
                Await AddBooleanField("Permissions", "AllowGiftCardActivate")
                Await AddIntegerFieldDefaultValue("Permissions", "AllowGiftCardActivate", 1)
                ' Each new flag starts as a copy of the row's AllowGiftCards value. A row with
                ' AllowGiftCards = 0 gets 0 in all four new columns, and the default of 1 applies
                ' only to rows inserted later.
                Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowGiftCardActivate] = [AllowGiftCards]")

                Await AddBooleanField("Permissions", "AllowGiftCardAddValue")
                Await AddIntegerFieldDefaultValue("Permissions", "AllowGiftCardAddValue", 1)
                Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowGiftCardAddValue] = [AllowGiftCards]")

                Await AddBooleanField("Permissions", "AllowGiftCardCashOut")
                Await AddIntegerFieldDefaultValue("Permissions", "AllowGiftCardCashOut", 1)
                Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowGiftCardCashOut] = [AllowGiftCards]")

                Await AddBooleanField("Permissions", "AllowGiftCardDeactivate")
                Await AddIntegerFieldDefaultValue("Permissions", "AllowGiftCardDeactivate", 1)
                Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowGiftCardDeactivate] = [AllowGiftCards]")

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

        Private Async Function AddGiftCardServerLogTable() As Task

            Try
                ' Any existing GiftCardServerLog table is dropped first, so this step always
                ' leaves an empty table with exactly the columns below.
                If Await TableExists("GiftCardServerLog") Then
                    Await DropTable("GiftCardServerLog")
                End If
                Await mAdo.SqlExecuteAsync("CREATE TABLE GiftCardServerLog(GiftCardServerLogId INT IDENTITY(1,1) NOT NULL, TimeDateStamp smalldatetime NULL, OperatorID INT NULL, TranCode nvarchar(50) NULL, AcctNo nvarchar(50) NULL, RefNo nvarchar(50) NULL, InvNo INT NULL, SequenceNo nvarchar(50) NULL, AuthCode nvarchar(50) NULL, Amount float NULL, Balance float NULL, Void BIT NULL, Archived BIT NULL)")
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

#End Region

#Region "Version 2.122.1"

        Private Async Function AddHtmlTemplatesTable() As Task
            Try
                ' Nothing checks for the table first. If the create throws, the catch logs it and
                ' the insert below is skipped.
                Await mAdo.SqlExecuteAsync("Create Table HtmlTemplates (TemplateID INT IDENTITY PRIMARY KEY, TemplateName NVarChar(50), Template NVarChar(Max))")
                ' Adds one starter template row, whose TemplateID comes from the IDENTITY column.
                Await mAdo.SqlExecuteAsync("Insert Into HtmlTemplates (TemplateName, Template) Values (N'Blank Page', N'<!DOCTYPE html><html><body><h1>...heading...</h1><p>...paragraph...</p></body></html>')")
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

#End Region

    End Class

End Namespace
