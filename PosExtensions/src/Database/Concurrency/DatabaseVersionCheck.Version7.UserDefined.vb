' Database upgrade steps for DatabaseVersionCheck that add KeyboardMap rows and replace a Tickets
' column with a separate LoyaltyCardTransactions table, all through mAdo.SqlExecuteAsync. Each
' step catches and logs its own exception, so a failing statement ends only that step and nothing
' is rethrown to the caller.
Imports PosExtensions.Database
Imports PosExtensions.Helpers
Imports SettingsHelpers

Namespace Database.Concurrency

    Partial Public Class DatabaseVersionCheck

        Private Async Function AddKeyboardMapUserDefined() As Task
            Try

                ' Each row stores the same ChrW character as both its English and display text;
                ' nothing here checks whether the row already exists.
                Await mAdo.SqlExecuteAsync("Insert Into KeyboardMap(EnglishText, DisplayText) Values ('" & ChrW(37) & "', '" & ChrW(37) & "')")
                Await mAdo.SqlExecuteAsync("Insert Into KeyboardMap(EnglishText, DisplayText) Values ('" & ChrW(63) & "', '" & ChrW(63) & "')")
                Await mAdo.SqlExecuteAsync("Insert Into KeyboardMap(EnglishText, DisplayText) Values ('" & ChrW(42) & "', '" & ChrW(42) & "')")
                Await mAdo.SqlExecuteAsync("Insert Into KeyboardMap(EnglishText, DisplayText) Values ('" & ChrW(43) & "', '" & ChrW(43) & "')")

            Catch ex As Exception
                ' A failed insert skips the inserts after it, while those before it stay applied.
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

        Private Async Function AddKeyboardMapUserDefined_5() As Task
            Try

                Await mAdo.SqlExecuteAsync("Insert Into KeyboardMap(EnglishText, DisplayText) Values ('" & ChrW(62) & "', '" & ChrW(62) & "')")

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

        Private Async Function AddLoyaltyCardAmountRedeemedTable() As Task
            Try
                ' Runs before the column drop, since SQL Server won't drop a column still bound to
                ' a constraint.
                Await DropConstraint("Tickets", "LoyaltyCardRedeemed")
                If Await DatabaseHelpers.ColumnExists("Tickets", "LoyaltyCardRedeemed") Then Await DropField("Tickets", "LoyaltyCardRedeemed")

                Await mAdo.SqlExecuteAsync("CREATE TABLE LoyaltyCardTransactions(LoyaltyCardTransactionId INT IDENTITY PRIMARY KEY, LoyaltyCardId Int, TicketId Int, " &
                                      "Amount Float, UserId Int, TerminalId Int, TimeDateStamp SmallDateTime, Void Bit, VoidByUserId Int, Archived Bit)")

                ' Void and Archived get default 0 only after the table exists, since the Create
                ' statement sets no defaults.
                Await AddIntegerFieldDefaultValue("LoyaltyCardTransactions", "Void", 0)
                Await AddIntegerFieldDefaultValue("LoyaltyCardTransactions", "Archived", 0)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

    End Class

End Namespace
