' Strips control characters from item names with one chained string replacement, and on failure
' logs the error and hands back the input instead of throwing.
Imports System.Data.SqlClient
Imports SettingsHelpers.ErrorLog
Imports Microsoft.VisualBasic

Public Module mMiscFunctions

    ''' <summary>
    ''' Removes control characters 1–31, including tab, LF and CR, plus DEL (127). Character 0 is
    ''' kept.
    ''' </summary>
    Public Function CleanSpecialChars(ByVal ItemName As String) As String

        Try
            Dim retString As String = String.Empty
            ' Each Replace returns a new string, so the chain makes 32 passes; their order does
            ' not matter, since deleting one character cannot form another removed one. Removed
            ' characters leave no gap: "Cola" & vbTab & "1L" & vbCrLf becomes "Cola1L", so a tab
            ' between words joins them.
            retString = ItemName.Replace(ChrW(1), "").
                Replace(ChrW(2), "").
                Replace(ChrW(3), "").
                Replace(ChrW(4), "").
                Replace(ChrW(5), "").
                Replace(ChrW(6), "").
                Replace(ChrW(7), "").
                Replace(ChrW(8), "").
                Replace(ChrW(9), "").
                Replace(ChrW(10), "").
                Replace(ChrW(11), "").
                Replace(ChrW(12), "").
                Replace(ChrW(13), "").
                Replace(ChrW(14), "").
                Replace(ChrW(15), "").
                Replace(ChrW(16), "").
                Replace(ChrW(17), "").
                Replace(ChrW(18), "").
                Replace(ChrW(19), "").
                Replace(ChrW(20), "").
                Replace(ChrW(21), "").
                Replace(ChrW(22), "").
                Replace(ChrW(23), "").
                Replace(ChrW(24), "").
                Replace(ChrW(25), "").
                Replace(ChrW(26), "").
                Replace(ChrW(27), "").
                Replace(ChrW(28), "").
                Replace(ChrW(29), "").
                Replace(ChrW(30), "").
                Replace(ChrW(31), "").
                Replace(ChrW(127), "")

            Return retString
        Catch ex As Exception
            ' A Nothing input fails here, is logged, and Nothing is returned.
            WriteErrorLog(ex)
            ' Callers therefore cannot treat the result as cleaned or as non-Nothing without
            ' checking it.
            Return ItemName
        End Try

    End Function

End Module
