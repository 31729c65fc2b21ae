Imports System.Globalization
Imports System.Threading
Imports LormeTia
Imports PosExtensions

''' <summary>
''' The receipt rule that a split-even check rests on: a total line prints each person's share of
''' the order split n ways (n above 1), and the whole amount otherwise.
''' </summary>
Public Class SplitReceiptArithmeticTests

    <Theory>
    <InlineData(24.81, 3, "8.27")>
    <InlineData(90.0, 4, "22.50")>
    <InlineData(24.81, 1, "24.81")>
    <InlineData(24.81, 0, "24.81")>
    Public Sub TotalLinePrintsTheShareOfAnEvenSplit(total As Double, splitCount As Double, printed As String)
        Dim saved = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
            Dim line = ReceiptPrinter.PrintTotals("Total", total, New CustomerReceiptInfo With {.SplitEvenCount = splitCount})
            Assert.Matches("Total:\s+\D*" & printed.Replace(".", "\.") & "\n", line)
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

End Class
