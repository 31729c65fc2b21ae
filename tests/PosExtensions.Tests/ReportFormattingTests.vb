' Checks the line layout helpers for receipts and mini reports, and how printable text is taken
' from card terminal print data. It also runs the mini report print path end to end. For that case
' the spooler is pointed at a fresh temporary folder through an environment variable. The test
' then reads back the one file named after the report title.
Imports PosExtensions

''' <summary>
''' Receipt and mini-report line layout on the 44-character receipt line, and a mini report
''' reaching the printer stand-in with each of its lines whole.
''' </summary>
Public Class ReportFormattingTests

    <Fact>
    Public Sub ExpandLineRpt_PadsBetweenTheTwoPartsToTheLineLengthLessFour()
        Dim line = MiniReportFormat.ExpandLineRpt("Total", "9.99")
        ' The result length is the receipt line length minus four, so the padding fills whatever
        ' the two parts leave.
        Assert.Equal(ReceiptPrinter.ReceiptLineLength() - 4, line.Length)
        Assert.StartsWith("Total ", line)
        Assert.EndsWith(" 9.99", line)
    End Sub

    <Fact>
    Public Sub ExpandLineRpt_LeavesTooLongPartsAsTheyAre()
        Dim left = New String("L"c, 30)
        Dim right = New String("R"c, 20)
        ' 30 plus 20 characters exceed that width, so the parts are joined with no padding.
        Assert.Equal(left & right, MiniReportFormat.ExpandLineRpt(left, right))
    End Sub

    <Fact>
    Public Sub CenterLineRpt_CentersOnThePrinterLineAndCutsLongText()
        ' (44 - 1 - 10 - 1) / 2 = 16 spaces before a 10-character line.
        Assert.Equal(New String(" "c, 16) & "ABCDEFGHIJ", MiniReportFormat.CenterLineRpt("ABCDEFGHIJ"))
        ' A 60-character input is cut so that 40 characters remain once the padding is trimmed.
        Assert.Equal(New String("X"c, 40).Length, MiniReportFormat.CenterLineRpt(New String("X"c, 60)).Trim.Length)
    End Sub

    <Fact>
    Public Sub DatacapPrintData_KeepsTheTextOfEachLineInOrder()
        Dim dcDirect = "<PrintData>" & vbLf & "<Line1>.VISA SALE</Line1>" & vbLf & "<Line2>.APPROVED</Line2>" & vbLf & "</PrintData>"
        ' Each line's text comes back in order, ended by a carriage return and without its leading
        ' dot.
        Assert.Equal("VISA SALE" & vbCr & "APPROVED" & vbCr, DatacapHelpers.ParsePrintDataDCDirect(dcDirect))
        ' The one-line form gives the same text, whether or not a line starts with a dot.
        Assert.Equal("VISA SALE" & vbCr & "APPROVED" & vbCr, DatacapHelpers.ParsePrintData("<PrintData><Line1>.VISA SALE</Line1><Line2>APPROVED</Line2></PrintData>"))
    End Sub

    <Fact>
    Public Sub PrintMiniReport_SendsEachLineWholeToThePrinter()
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "PosExtensionsTests", Guid.NewGuid().ToString("N"))
        ' A new GUID folder keeps files from earlier runs out of the single-file lookup below.
        Environment.SetEnvironmentVariable(Printers.Spooler.FolderVariable, folder)
        MiniReportFormat.PrintMiniReport("DRAWER REPORT" & vbCr & "CASH 20.00", "drawer reset report")
        ' Spaces in the report title appear as hyphens in the file name.
        Dim printed = IO.Directory.GetFiles(folder, "*drawer-reset-report*").Single()
        ' The report separated by carriage returns comes back as two lines; trimming allows for
        ' padding added on the way.
        Assert.Equal({"DRAWER REPORT", "CASH 20.00"}, IO.File.ReadAllLines(printed).Select(Function(x) x.Trim()))
        ' Deleting the folder and its file leaves nothing behind for later runs.
        IO.Directory.Delete(folder, True)
    End Sub

End Class
