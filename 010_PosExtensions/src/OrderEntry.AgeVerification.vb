Partial Public Class OrderEntry
    Private Shared Function GetAgeVerified(ByVal Birthday As Date) As Integer
        Try
            Dim OldGirl As Integer = 0
            Dim Birthdate As Date = New Date((Ported.VisualBasic.DateAndTime.Year(Birthday)), (Ported.VisualBasic.DateAndTime.Month(Birthday)), (Ported.VisualBasic.DateAndTime.Day(Birthday)))

            ' DateDiff "yyyy" counts year boundaries crossed, not full years: born on 31 December,
            ' the next day already gives 1.
            OldGirl = Ported.VisualBasic.DateAndTime.DateDiff("yyyy", Birthdate, Ported.VisualBasic.DateAndTime.Now)
            ' Take one off while this year's birthday is still ahead; Now includes the time of
            ' day, so the birthday itself counts.
            If Date.Compare(Ported.VisualBasic.DateAndTime.Now, Ported.VisualBasic.DateAndTime.DateSerial(Ported.VisualBasic.DateAndTime.Year(Ported.VisualBasic.DateAndTime.Now), Ported.VisualBasic.DateAndTime.Month(Birthdate), Ported.VisualBasic.DateAndTime.Day(Birthdate))) < 0 Then
                OldGirl -= 1
            End If
            Return OldGirl
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Failures are logged and give an age of 0.
            Return 0
        End Try
    End Function

End Class
