' Brings an older database schema up to date for combo discounts and for customer blocking, as two
' async steps of the partial version check. Each step tests whether a table or column already
' exists before creating it, so running a step again skips the schema changes already made. Any
' exception is written to the error log and not rethrown, so the caller carries on.
Imports SettingsHelpers
Imports LormeTia.Enums
Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck


    Private Async Function AddComboGroupFields() As Task
        Try

            ' Creating the table, setting its defaults and seeding the sample combo row only
            ' happen together when the Combos table is missing.
            If Not Await TableExists("Combos") Then

                Await mAdo.SqlExecuteAsync("CREATE TABLE Combos(ComboID INT IDENTITY Primary Key, Description NVarChar(50), Disable BIT, Price Float, Upsize FLOAT, Expires SMALLDATETIME, TimeOn SMALLDATETIME, TimeOff SMALLDATETIME, Category1 INT, Category2 INT, Category3 INT, Category4 INT, Category5 INT)")
                Await AddIntegerFieldDefaultValue("Combos", "Disable", 0)
                ' Price and Upsize are Float columns but are given their default through the
                ' integer helper with 0.
                Await AddIntegerFieldDefaultValue("Combos", "Price", 0)
                Await AddIntegerFieldDefaultValue("Combos", "Upsize", 0)
                Await AddDateFieldDefaultValue("Combos", "Expires")
                Await AddDateFieldDefaultValue("Combos", "TimeOn")
                Await AddDateFieldDefaultValue("Combos", "TimeOff")
                Await AddIntegerFieldDefaultValue("Combos", "Category1", 0)
                Await AddIntegerFieldDefaultValue("Combos", "Category2", 0)
                Await AddIntegerFieldDefaultValue("Combos", "Category3", 0)
                Await AddIntegerFieldDefaultValue("Combos", "Category4", 0)
                Await AddIntegerFieldDefaultValue("Combos", "Category5", 0)

                Await mAdo.SqlExecuteAsync("Insert Into Combos (Description, Disable, Price, Upsize, Expires, TimeOn, TimeOff, Category1, Category2, Category3, Category4, Category5) Values (N'COMBO 1 DISCOUNT',0,5,2,'1/1/2019','1/1/2019 12:00','1/1/2019 12:00',7,16,22,0,0)")

            End If

            If Not Await DatabaseHelpers.ColumnExists("RegularMenu", "ExcludeFromCombos") Then

                Await AddBooleanField("RegularMenu", "ExcludeFromCombos")
                Await AddIntegerFieldDefaultValue("RegularMenu", "ExcludeFromCombos", 0)

                ' A default applies only to rows inserted later, so existing rows are set to 0
                ' explicitly.
                Await mAdo.SqlExecuteAsync("Update RegularMenu Set ExcludeFromCombos = 0")

            End If

            ' Outside any existence check, so item type 10 is rewritten as Combo Discount on every
            ' run.
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ItemTypeDescription = N'Combo Discount', ItemTypeParentCategoryId=0, IsOptional=0, ReportCaption=N'Combo Discount' Where ItemTypeId=10")

        Catch ex As Exception
            ' A failure skips the remaining statements of this step.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function AddCustomerBlockFieldAndPermission() As Task
        Try

            If Not Await DatabaseHelpers.ColumnExists("Customers", "IsBlocked") Then

                Await AddBooleanField("Customers", "IsBlocked")
                Await AddIntegerFieldDefaultValue("Customers", "IsBlocked", 0)

                Await mAdo.SqlExecuteAsync("Update Customers Set IsBlocked = 0")

            End If

            If Not Await DatabaseHelpers.ColumnExists("Customers", "ReasonBlocked") Then

                Await DatabaseHelpers.AddVarCharColumn("Customers", "ReasonBlocked", 50)

            End If

            If Not Await DatabaseHelpers.ColumnExists("Permissions", "AllowCustomerUnblock") Then

                Await AddBooleanField("Permissions", "AllowCustomerUnblock")

                ' Existing permission rows are set to allow unblocking, since no default is added
                ' for this column.
                Await mAdo.SqlExecuteAsync("Update Permissions Set AllowCustomerUnblock = 1")

            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

End Class
End Namespace
