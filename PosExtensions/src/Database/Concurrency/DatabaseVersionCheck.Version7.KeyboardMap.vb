' Two schema upgrade steps for the database version check. One adds a 50-character ReportCaption
' column to ItemTypes and fills it for ids 1 to 18. The other creates a KeyboardMap table if it is
' absent and seeds one row per lowercase letter. Each step runs its statements one after another
' through mAdo. Any exception is logged and swallowed, so the returned task completes even when a
' step stops part way.
Imports Microsoft.VisualBasic
Imports PosExtensions.Database
Imports SettingsHelpers
Imports PosExtensions.Models
Imports PosExtensions.AdoDb
Imports System.Threading.Tasks
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json
Imports PosExtensions.Concurrency.Version12Updates

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    ''' <summary>
    ''' The updates have no guard, so every call resets the captions for ids 1 to 18. An id with no
    ''' row matches nothing and is skipped without error.
    ''' </summary>
    Private Async Function AddItemTypeCaptionField() As Task
        Try
            Await DatabaseHelpers.AddVarCharField("ItemTypes", "ReportCaption", 50)
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Regular Menu Items' Where ItemTypeId = 1")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Pizza Menu Items' Where ItemTypeId = 2")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Bar Menu Items' Where ItemTypeId = 3")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Retail Items' Where ItemTypeId = 4")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Misc Items' Where ItemTypeId = 5")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Surcharges' Where ItemTypeId = 6")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Gift Card Sales' Where ItemTypeId = 7")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Regular Menu Modifiers' Where ItemTypeId = 8")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Bar Menu Modifiers' Where ItemTypeId = 9")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Pizza Size' Where ItemTypeId = 10")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Pizza Style' Where ItemTypeId = 11")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Pizza Ingredient' Where ItemTypeId = 12")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Pizza Prep Item' Where ItemTypeId = 13")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Delivery Charges' Where ItemTypeId = 14")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Container Charges' Where ItemTypeId = 15")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Item Instructions' Where ItemTypeId = 16")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Customer Account Payments' Where ItemTypeId = 17")
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption = 'Bottle Deposits' Where ItemTypeId = 18")
        Catch ex As Exception
            ' Not rethrown, so updates that already ran stay applied and the rest are not
            ' attempted.
            Call ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddKeyboardMap() As Task
        Try
            ' This check makes repeat runs do nothing. It also means that if the table was created
            ' but seeding failed, a later run will not seed it.
            If Await TableExists("KeyboardMap") Then
                Exit Function
            End If
            Await mAdo.SqlExecuteAsync("Create Table KeyboardMap(KeyboardMapId INT IDENTITY PRIMARY KEY, EnglishText VarChar(1), DisplayText VarChar(5))")
            ' Asc("a") is 97 and Asc("z") is 122, giving 26 rows where each letter maps to itself,
            ' such as ('a', 'a'). Only letters are concatenated, so no quotes need escaping.
            For I As Integer = Asc("a") To Asc("z")
                Await mAdo.SqlExecuteAsync("Insert Into KeyboardMap(EnglishText, DisplayText) Values ('" & ChrW(I) & "', '" & ChrW(I) & "')")
            Next
        Catch ex As Exception
            ' Logged and swallowed like the caption step, so callers cannot tell a partial seed
            ' from success.
            Call ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
