Imports PosExtensions

''' <summary>
''' Receipt and mini-report line layout on the 44-character receipt line.
''' </summary>
Public Class ReportFormattingTests

    <Fact>
    Public Sub ExpandLineRpt_PadsBetweenTheTwoPartsToTheLineLengthLessFour()
        Dim line = MiniReportFormat.ExpandLineRpt("Total", "9.99")
        Assert.Equal(ReceiptPrinter.ReceiptLineLength() - 4, line.Length)
        Assert.StartsWith("Total ", line)
        Assert.EndsWith(" 9.99", line)
    End Sub

    <Fact>
    Public Sub ExpandLineRpt_LeavesTooLongPartsAsTheyAre()
        Dim left = New String("L"c, 30)
        Dim right = New String("R"c, 20)
        Assert.Equal(left & right, MiniReportFormat.ExpandLineRpt(left, right))
    End Sub

    <Fact>
    Public Sub CenterLineRpt_CentersOnThePrinterLineAndCutsLongText()
        ' (44 - 1 - 10 - 1) / 2 = 16 spaces before a 10-character line.
        Assert.Equal(New String(" "c, 16) & "ABCDEFGHIJ", MiniReportFormat.CenterLineRpt("ABCDEFGHIJ"))
        Assert.Equal(New String("X"c, 40).Length, MiniReportFormat.CenterLineRpt(New String("X"c, 60)).Trim.Length)
    End Sub

    <Fact>
    Public Sub DatacapPrintData_KeepsTheTextOfEachLineInOrder()
        Dim dcDirect = "<PrintData>" & vbLf & "<Line1>.VISA SALE</Line1>" & vbLf & "<Line2>.APPROVED</Line2>" & vbLf & "</PrintData>"
        Assert.Equal("VISA SALE" & vbCr & "APPROVED" & vbCr, DatacapHelpers.ParsePrintDataDCDirect(dcDirect))
        Assert.Equal("VISA SALE" & vbCr & "APPROVED" & vbCr, DatacapHelpers.ParsePrintData("<PrintData><Line1>.VISA SALE</Line1><Line2>APPROVED</Line2></PrintData>"))
    End Sub

End Class
