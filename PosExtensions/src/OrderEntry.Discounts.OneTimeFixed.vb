' Finds or creates a one-time fixed-amount discount row for a given amount, so repeated requests
' for the same amount reuse one stored record. The lookup and any new row carry the same pre-tax
' flag, derived from a setting. A row created under one setting value is therefore not matched
' after the setting changes.
Imports LormeTia
Imports System.Data.Entity
Imports SettingsHelpers
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic

Partial Public Class OrderEntry

    Public Shared Async Function VerifyOneTimeFixedDiscount(ByVal amount As Double) As Task(Of Discount)

        Try

            Dim preTax = Await MiscUtilities.GetBool("DeductFixedDiscountFromVatTotal", False)
            ' The setting is about deducting from the VAT total, so PreTax is its inverse. With
            ' the default False, discounts are stored as pre-tax.
            preTax = Not preTax

            Using db As New AppDBContext()

                ' A match must also be unexpired. If only expired rows exist for this amount, a
                ' new one is created.
                Dim existingDiscount = _
                    Await db.Discounts.FirstOrDefaultAsync(Function(x) x.Amount = amount AndAlso x.Calculation = 0 And x.OneTime = True AndAlso x.EndDate >= Now _
                     AndAlso x.PreTax = preTax)

                If existingDiscount Is Nothing Then
                    Dim newFixedDiscount As New Discount

                    newFixedDiscount.Calculation = 0
                    newFixedDiscount.Amount = amount
                    newFixedDiscount.Disable = False
                    newFixedDiscount.OneTime = True
                    newFixedDiscount.PreTax = preTax

                    newFixedDiscount.DiscountName = "One Time Fixed Discount " & FormatCurrency(amount)
                    newFixedDiscount.ButtonPosition = 0
                    newFixedDiscount.PrintText = "One Time Fixed Discount " & FormatCurrency(amount)
                    newFixedDiscount.Method = 0
                    newFixedDiscount.StartDate = Now()
                    ' A ten-year end date keeps the new row matching the EndDate test above for
                    ' that long.
                    newFixedDiscount.EndDate = DateAdd(DateInterval.Year, 10, Now)
                    newFixedDiscount.RestrictTime = False
                    db.Discounts.Add(newFixedDiscount)
                    Await db.SaveChangesAsync()
                    Return newFixedDiscount
                Else
                    Return existingDiscount
                End If

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any settings or database failure is logged and gives Nothing, so callers must handle
            ' a null discount.
            Return Nothing
        End Try

    End Function



End Class
