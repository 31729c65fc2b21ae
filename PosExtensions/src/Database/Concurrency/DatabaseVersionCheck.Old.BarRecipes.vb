' Each private async step below changes the database schema or seed data through mAdo and the
' shared helpers, and logs any exception instead of rethrowing it. The bar recipe step creates a
' category table, seeds six rows, adds a category column and fills it by recipe id range. The
' other steps add a blocked phone numbers table, add and grant a permission column, and rename one
' location setting type.
Imports PosExtensions.Database.DatabaseHelpers

Namespace Database.Concurrency

    Partial Public Class DatabaseVersionCheck

        Private Async Function AddBarRecipeCategories() As Task
            Try
                ' With the IDENTITY default of seed 1 and step 1, inserting in this order gives
                ' Whiskey 1, Vodka 2, Rum 3, Gin 4, Martini 5 and Wine 6.
                Await mAdo.SqlExecuteAsync("Create Table BarRecipeCategories (BarRecipeCategoryId INT IDENTITY PRIMARY KEY, BarRecipeCategory nVarChar(50))")
                Await mAdo.SqlExecuteAsync("Insert Into BarRecipeCategories (BarRecipeCategory) Values ('Whiskey')")
                Await mAdo.SqlExecuteAsync("Insert Into BarRecipeCategories (BarRecipeCategory) Values ('Vodka')")
                Await mAdo.SqlExecuteAsync("Insert Into BarRecipeCategories (BarRecipeCategory) Values ('Rum')")
                Await mAdo.SqlExecuteAsync("Insert Into BarRecipeCategories (BarRecipeCategory) Values ('Gin')")
                Await mAdo.SqlExecuteAsync("Insert Into BarRecipeCategories (BarRecipeCategory) Values ('Martini')")
                Await mAdo.SqlExecuteAsync("Insert Into BarRecipeCategories (BarRecipeCategory) Values ('Wine')")

                ' The column is added before its default of 1 is set, so recipes added later
                ' default to category 1.
                Await AddIntegerField("BarRecipes", "BarRecipeCategoryId")
                Await AddIntegerFieldDefaultValue("BarRecipes", "BarRecipeCategoryId", 1)

                ' The id ranges map 1–100 to 1, 101–300 to 2, 301–500 to 3 and 501–700 to 4;
                ' anything above 700 maps to 5. For example, id 450 gets 3. None of these updates
                ' assigns category 6.
                Await mAdo.SqlExecuteAsync("Update BarRecipes Set BarRecipeCategoryId=1 Where BarRecipeId<=100")
                Await mAdo.SqlExecuteAsync("Update BarRecipes Set BarRecipeCategoryId=2 Where (BarRecipeId>100 And BarRecipeId<=300)")
                Await mAdo.SqlExecuteAsync("Update BarRecipes Set BarRecipeCategoryId=3 Where (BarRecipeId>300 And BarRecipeId<=500)")
                Await mAdo.SqlExecuteAsync("Update BarRecipes Set BarRecipeCategoryId=4 Where (BarRecipeId>500 And BarRecipeId<=700)")
                Await mAdo.SqlExecuteAsync("Update BarRecipes Set BarRecipeCategoryId=5 Where (BarRecipeId>700)")

            Catch ex As Exception
                ' A failure skips every later statement, and statements that already ran remain
                ' applied.
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function AddBlockedPhoneNumbersTable() As Task
            Try
                ' The existence check means a repeated run skips table creation.
                If Not Await TableExists("BlockedPhoneNumbers") Then
                    Await mAdo.SqlExecuteAsync("CREATE TABLE BlockedPhoneNumbers(BlockedPhoneNumberID INT IDENTITY Primary Key, PhoneNumber NVarChar(20), ReasonBlocked NVarChar(255), CustomerId Int NULL, TimeDateStamp DateTime2)")
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function AddChangeDrawerStartAmountPermission() As Task
            Try
                If Not Await ColumnExists("Permissions", "AllowChangeDrawerStartAmount") Then
                    Await AddBooleanField("Permissions", "AllowChangeDrawerStartAmount")
                    ' This runs only when the column was just added, and it sets the flag on every
                    ' existing row.
                    Await mAdo.SqlExecuteAsync("Update Permissions Set AllowChangeDrawerStartAmount = 1")
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function AddCloudLocationSettingTypeID() As Task
            Try
                ' Only the row with id 18 is renamed; if that row is missing, the update changes
                ' nothing.
                Await mAdo.SqlExecuteAsync("Update LocationSettingsTypes Set SettingTypeDesc = N'Cloud Service' Where LocationSettingsTypeId = 18")
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

    End Class

End Namespace
