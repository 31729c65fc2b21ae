' Computes a person's age in completed years from a birthday by taking the calendar-year
' difference and subtracting one while this year's birthday is still ahead; any error is logged
' and yields 0.
Partial Public Class OrderEntry
    Private Shared Function GetAgeVerified(ByVal Birthday As Date) As Integer
        Try
            Dim OldGirl As Integer = 0
            ' Rebuilding the date from its year, month and day drops any time-of-day part.
            Dim Birthdate As Date = New Date((Microsoft.VisualBasic.DateAndTime.Year(Birthday)), (Microsoft.VisualBasic.DateAndTime.Month(Birthday)), (Microsoft.VisualBasic.DateAndTime.Day(Birthday)))

            OldGirl = Microsoft.VisualBasic.DateAndTime.DateDiff("yyyy", Birthdate, Microsoft.VisualBasic.DateAndTime.Now)
            ' DateDiff counts only year boundaries, so someone born in June and checked in March
            ' has the count lowered by one here.
            If Date.Compare(Microsoft.VisualBasic.DateAndTime.Now, Microsoft.VisualBasic.DateAndTime.DateSerial(Microsoft.VisualBasic.DateAndTime.Year(Microsoft.VisualBasic.DateAndTime.Now), Microsoft.VisualBasic.DateAndTime.Month(Birthdate), Microsoft.VisualBasic.DateAndTime.Day(Birthdate))) < 0 Then
                OldGirl -= 1
            End If
            Return OldGirl
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
