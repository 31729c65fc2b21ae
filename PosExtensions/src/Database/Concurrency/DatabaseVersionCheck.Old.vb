' Upgrades the database schema with permission columns and age-verification tables, and is
' compiled only when mPos_ver is not "zenrarex". Each method checks for a column with
' DatabaseHelpers.ColumnExists, adds it only when it is absent, then fills in existing rows, so a
' step can run again against an already upgraded database. Every method catches its own exceptions
' and writes them to the error log instead of rethrowing, so one failed step does not stop the
' caller.
#If mPos_ver <> "zenrarex" Then
Imports System.Threading.Tasks
Imports System.Windows

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddAdjustQuantityPermission() As Task
        Try

            If Not Await DatabaseHelpers.ColumnExists("Permissions", "AllowQuantityAdjust") Then
                Await AddBooleanField("Permissions", "AllowQuantityAdjust")
                ' The update must come after the column is added. It sets every existing
                ' Permissions row to 1, so current roles keep quantity adjustment after the
                ' upgrade.
                Await SqlExecuteAsync("Update Permissions Set AllowQuantityAdjust=1")
            End If

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddAgeVerificationTables() As Task
        Try

            If Not Await DatabaseHelpers.ColumnExists("MenuCategories", "MinimumAgeVerification") Then
                Await AddIntegerField("MenuCategories", "MinimumAgeVerification")
                ' The default covers rows inserted later. The update below sets the rows that
                ' already exist, because adding a default does not change them.
                Await AddIntegerFieldDefaultValue("MenuCategories", "MinimumAgeVerification", 0)

                Await SqlExecuteAsync("Update MenuCategories Set MinimumAgeVerification = 0")
            End If

            ' The table creation and seed inserts sit outside the column check. If CREATE TABLE
            ' throws, control jumps to the catch, and the seed rows and the log table are skipped.
            Await SqlExecuteAsync("CREATE TABLE AgeVerificationMethods(AgeVerificationMethodId INT IDENTITY(1,1) NOT NULL, " &
                                      "AgeVerificationMethod nVarchar(25), ButtonPosition INT, ShowKeyboard BIT NULL, KeyboardPrompt nVarchar(35))")

            ' The doubled apostrophe escapes the quote inside the SQL literal, so the stored value
            ' is DRIVER'S LICENSE. Rows with ShowKeyboard 1 carry a prompt, and rows with 0 have
            ' an empty one.
            Await SqlExecuteAsync("Insert Into AgeVerificationMethods(AgeVerificationMethod, ButtonPosition, ShowKeyboard, KeyboardPrompt) Values('" & "DRIVER''S LICENSE', 1, 0, '')")
            Await SqlExecuteAsync("Insert Into AgeVerificationMethods(AgeVerificationMethod, ButtonPosition, ShowKeyboard, KeyboardPrompt) Values('" & "PASSPORT', 2, 1, 'ENTER THE PASSPORT NUMBER')")
            Await SqlExecuteAsync("Insert Into AgeVerificationMethods(AgeVerificationMethod, ButtonPosition, ShowKeyboard, KeyboardPrompt) Values('" & "GOVERNMENT ISSUED ID', 3, 0, '')")
            Await SqlExecuteAsync("Insert Into AgeVerificationMethods(AgeVerificationMethod, ButtonPosition, ShowKeyboard, KeyboardPrompt) Values('" & "SCHOOL ID', 4, 1, 'ENTER THE CARD NUMBER')")
            Await SqlExecuteAsync("Insert Into AgeVerificationMethods(AgeVerificationMethod, ButtonPosition, ShowKeyboard, KeyboardPrompt) Values('" & "OTHER ID', 5, 1, 'ENTER A DESCRIPTION OF THE ID')")

            ' Each log row points to a method by AgeVerificationMethodId and to a ticket by
            ' TicketId. Birthdate may be null.
            Await SqlExecuteAsync("CREATE TABLE AgeVerificationLog(AgeVerificationLogId INT IDENTITY(1,1) NOT NULL, AgeVerificationMethodId INT, " &
                                               "TicketId INT, Birthdate smalldatetime NULL, Description nVarchar(25))")

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function AddAllowEditCustomerPermission() As Task
        Try
            If Not Await DatabaseHelpers.ColumnExists("Permissions", "AllowEditCustomer") Then
                Await AddBooleanField("Permissions", "AllowEditCustomer")
                Await SqlExecuteAsync("Update Permissions Set AllowEditCustomer = 1")
            End If

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Private Async Function AddAllowWeightChangePermission() As Task
        Try

            If Not Await DatabaseHelpers.ColumnExists("Permissions", "AllowWeightChange") Then
                Await AddBooleanField("Permissions", "AllowWeightChange")
                Await AddIntegerFieldDefaultValue("Permissions", "AllowWeightChange", 0)
                ' Only rows with AllowPriceChange = 1 are set to 1 here. For example, a row with
                ' AllowPriceChange 0 is not touched by this update.
                Await SqlExecuteAsync("Update Permissions Set AllowWeightChange = 1 Where AllowPriceChange = 1")
            End If

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
#End If
