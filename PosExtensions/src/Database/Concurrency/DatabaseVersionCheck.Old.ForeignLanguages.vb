' Widens the text columns of the ForeignLanguages table and normalizes language names, as one step
' of the partial DatabaseVersionCheck class. The method sends raw SQL through the class's shared
' mAdo helper and awaits each statement before sending the next, so the changes run strictly in
' order. An exception ends the sequence at the failing statement and is written to the error log
' instead of reaching the caller.
Imports PosExtensions.Database.Entities
Imports SettingsHelpers
Imports System.ComponentModel.DataAnnotations
Imports System.Transactions
Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Sets EnglishText and Language1 through Language26 to nvarchar(1000), 27 columns in all, then
    ''' upper-cases LanguageName. Each statement sets a fixed target type or applies Upper, so a
    ''' repeat run produces the same end state.
    ''' </summary>
    Private Async Function ForeignLanguagesFieldSizeFix() As Task
        ' This method does not undo earlier statements when a later one throws. For example, a
        ' failure on Language3 leaves EnglishText through Language2 widened and skips everything
        ' after it.
        Try

            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [EnglishText] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language1] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language2] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language3] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language4] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language5] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language6] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language7] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language8] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language9] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language10] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language11] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language12] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language13] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language14] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language15] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language16] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language17] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language18] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language19] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language20] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language21] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language22] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language23] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language24] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language25] [nvarchar](1000)")
            Await mAdo.SqlExecuteAsync($"Alter Table ForeignLanguages Alter Column [Language26] [nvarchar](1000)")
            ' The statement has no Where clause, so every row in Languages is rewritten. For
            ' example, 'French' becomes 'FRENCH'.
            Await mAdo.SqlExecuteAsync($"Update Languages Set LanguageName=Upper(LanguageName)")
        Catch ex As Exception
            ' The exception is logged and swallowed, so the caller's Await completes normally even
            ' when the sequence stopped part way.
            ex.WriteErrorLog
        End Try

    End Function

End Class
End Namespace
