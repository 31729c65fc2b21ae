' Adds ticket-detail prep text fields, a modifier flag and loyalty-card columns to existing
' tables, then fills those columns for rows already stored. Each step awaits its helper calls one
' at a time inside a try block. A failure skips the rest of that step, goes to WriteErrorLog and
' is not rethrown. All SQL runs through the shared mAdo object.
Imports System.Runtime.CompilerServices
Imports ADOX
Imports Welsanex8
Imports PosExtensions.LormeTia
Imports PosExtensions.DatabaseConcurrency
Imports PosExtensions.Language
Imports SettingsHelpers
Imports DatabaseHelpers
Imports System.Security.Cryptography


Namespace Database.Concurrency

Partial Public Class DatabaseVersionCheck


    Private Async Function AddTicketDetailPrepFields() As Task


        Try

            Await DatabaseHelpers.AddVarCharField("TicketDetails", "PrepPrinters", 100)
            Await DatabaseHelpers.AddVarCharField("TicketDetails", "PrepText", 100)
            Await DatabaseHelpers.AddVarCharField("TicketDetails", "PrepText2", 100)

            ' Existing ticket lines get empty strings in the three new columns, so each one holds
            ' a known value.
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set PrepPrinters = ''")
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set PrepText = ''")
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set PrepText2 = ''")

            Await DatabaseHelpers.AddVarCharField("PizzaSizes", "PrepTextLanguage2", 100)
            Await DatabaseHelpers.AddVarCharField("PizzaStyles", "PrepTextLanguage2", 100)
            Await DatabaseHelpers.AddVarCharField("PizzaIngredients", "PrepTextLanguage2", 100)

            ' The second-language prep text starts as a copy of each row's current PrepText, so
            ' both stay equal until one is changed.
            Await mAdo.SqlExecuteAsync("Update PizzaSizes Set PrepTextLanguage2 = [PrepText]")
            Await mAdo.SqlExecuteAsync("Update PizzaStyles Set PrepTextLanguage2  = [PrepText]")
            Await mAdo.SqlExecuteAsync("Update PizzaIngredients Set PrepTextLanguage2  = [PrepText]")

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function AddTicketDetailsIsModifierField() As Task
        Try


            Await AddBooleanField("TicketDetails", "IsModifier")
            Await AddIntegerFieldDefaultValue("TicketDetails", "IsModifier", 0)
            ' Item types 8, 9, 11, 12, 15, 16 and 18 are flagged as modifiers: ItemTypeId 9 gets
            ' 1, while ItemTypeId 10 gets 0 from the next statement. A null ItemTypeId matches
            ' neither statement, so that row is left unchanged.
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set IsModifier=1 Where ((ItemTypeId=8) Or (ItemTypeId=9)Or (ItemTypeId=11) Or (ItemTypeId=12) Or (ItemTypeId=15) Or (ItemTypeId=16) Or (ItemTypeId=18))")
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set IsModifier=0 Where ((ItemTypeId<>8) And (ItemTypeId<>9) And (ItemTypeId<>11) And (ItemTypeId<>12) And (ItemTypeId<>15) And (ItemTypeId<>16) And (ItemTypeId<>18))")
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddTicketsLoyaltyBonusField() As Task
        Try


            Await AddDoubleColumn("Tickets", "LoyaltyCardBonus")
            ' The default and this update give new and existing tickets a bonus of 0.
            Await AddIntegerFieldDefaultValue("Tickets", "LoyaltyCardBonus", 0)
            Await mAdo.SqlExecuteAsync("Update Tickets Set LoyaltyCardBonus=0")
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddTicketsLoyaltyCardIdField() As Task
        Try


            Await AddIntegerField("Tickets", "LoyaltyCardId")
            Await AddIntegerFieldDefaultValue("Tickets", "LoyaltyCardId", 0)
            Await AddDoubleColumn("Tickets", "LoyaltyCardRedeemed")
            Await AddIntegerFieldDefaultValue("Tickets", "LoyaltyCardRedeemed", 0)
            ' One statement sets both loyalty columns to 0 for tickets already stored.
            Await mAdo.SqlExecuteAsync("Update Tickets Set LoyaltyCardId=0, LoyaltyCardRedeemed=0")
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function


End Class
End Namespace
