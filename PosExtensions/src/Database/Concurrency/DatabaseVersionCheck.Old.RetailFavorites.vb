' Two schema-upgrade steps for the partial DatabaseVersionCheck class, both run through mAdo and
' DatabaseHelpers. One adds a RetailFavorite flag to RegularMenu and seeds it from each row's SKU.
' The other adds a BackgroundColor column to ScheduleShifts and assigns a named color per ShiftId.
' Each step catches and logs its own exceptions, so a failure never reaches the caller.
Imports System.Data.SqlClient
Imports PosExtensions.Database.Tables
Imports SettingsHelpers
Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddRetailFavoritesField() As Task

        Try

            Dim Exists = Await DatabaseHelpers.ColumnExists("RegularMenu", "RetailFavorite")
            ' Seeding happens only when the column is new, so a rerun does not reset flags that
            ' were edited later.
            If Not Exists Then

                Await AddBooleanField("RegularMenu", "RetailFavorite")
                Await AddIntegerFieldDefaultValue("RegularMenu", "RetailFavorite", 0)
                ' Existing rows are zeroed explicitly so every row has a value before the SKU rule
                ' runs.
                Await mAdo.SqlExecuteAsync("Update RegularMenu Set RetailFavorite=0")

                ' SQL Len ignores trailing spaces, so SKU 'A' or 'A ' stays 0, while 'AB' becomes
                ' 1.
                Await mAdo.SqlExecuteAsync("Update RegularMenu Set RetailFavorite=1 Where (SKU Is Not Null) And (Len(SKU)>1)")

            End If

        Catch ex As Exception

            ' The error is logged but not rethrown, so the version check carries on after a
            ' failure.
            ErrorLog.WriteErrorLog(ex, NameOf(AddRetailFavoritesField))
        End Try


    End Function
    Private Async Function AddScheduleShiftsColorField() As Task
        Try

            Await DatabaseHelpers.AddVarCharColumn("ScheduleShifts", "BackgroundColor", 50)
            ' Every row gets a default first, so ShiftIds outside 1–13 keep DarkSlateGray.
            Await mAdo.SqlExecuteAsync($"Update ScheduleShifts Set BackgroundColor = 'DarkSlateGray'")
            Await mAdo.SqlExecuteAsync($"Update ScheduleShifts Set BackgroundColor = 'DarkSlateGray' Where ShiftId = 1")
            Await mAdo.SqlExecuteAsync($"Update ScheduleShifts Set BackgroundColor = 'Sienna' Where ShiftId = 2")
            Await mAdo.SqlExecuteAsync($"Update ScheduleShifts Set BackgroundColor = 'DarkSlateGray' Where ShiftId = 3")
            Await mAdo.SqlExecuteAsync($"Update ScheduleShifts Set BackgroundColor = 'DarkSlateBlue' Where ShiftId = 4")
            Await mAdo.SqlExecuteAsync($"Update ScheduleShifts Set BackgroundColor = 'DarkBlue' Where ShiftId = 5")
            Await mAdo.SqlExecuteAsync($"Update ScheduleShifts Set BackgroundColor = 'IndianRed' Where ShiftId = 6")
            Await mAdo.SqlExecuteAsync($"Update ScheduleShifts Set BackgroundColor = 'SaddleBrown' Where ShiftId = 7")
            Await mAdo.SqlExecuteAsync($"Update ScheduleShifts Set BackgroundColor = 'Peru' Where ShiftId = 8")
            Await mAdo.SqlExecuteAsync($"Update ScheduleShifts Set BackgroundColor = 'DarkOrange' Where ShiftId = 9")
            Await mAdo.SqlExecuteAsync($"Update ScheduleShifts Set BackgroundColor = 'DarkOliveGreen' Where ShiftId = 10")
            Await mAdo.SqlExecuteAsync($"Update ScheduleShifts Set BackgroundColor = 'Indigo' Where ShiftId = 11")
            Await mAdo.SqlExecuteAsync($"Update ScheduleShifts Set BackgroundColor = 'DimGray' Where ShiftId = 12")
            Await mAdo.SqlExecuteAsync($"Update ScheduleShifts Set BackgroundColor = 'MidnightBlue' Where ShiftId = 13")


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(AddScheduleShiftsColorField))
        End Try
    End Function

End Class
End Namespace
