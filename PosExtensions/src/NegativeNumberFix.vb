' Switches the current thread's culture to one where negative currency amounts use pattern 1, such
' as "-$5.00".
Imports SettingsHelpers

Public Class NegativeNumberFix

    Public Shared Sub SetNegativeCurrencySymbol()
        Try
            ' The clone gives a writable NumberFormat, and only the calling thread is changed.
            Dim cultureClone As System.Globalization.CultureInfo = CType(System.Threading.Thread.CurrentThread.CurrentCulture.Clone, System.Globalization.CultureInfo)
            cultureClone.NumberFormat.CurrencyNegativePattern = 1
            System.Threading.Thread.CurrentThread.CurrentCulture = cultureClone
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

End Class
