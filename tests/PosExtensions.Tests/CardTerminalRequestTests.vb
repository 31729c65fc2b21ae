' Builds two card terminal request XML strings from request objects and checks the amounts written
' into them. The tip adjust keeps purchase and gratuity as separate elements. The void by record
' number writes one purchase amount that is the sale plus its tip. The thread culture is pinned to
' invariant and restored in Finally, so the number text does not vary by machine.
Imports System.Globalization
Imports System.Threading
Imports LormeTia
Imports PosExtensions

''' <summary>
''' The amounts that the card terminal's requests carry: a tip adjust sends the sale and
''' its tip apart, a void takes back the sale and its tip together.
''' </summary>
Public Class CardTerminalRequestTests

    <Fact>
    Public Sub TipAdjustSendsTheSaleAndItsTipOfTheRecord_AVoidTakesBackBothTogether()
        Dim saved = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
            Dim adjust = DCDirectTransaction.DCDirectXML(New DatacapRequest With {.TranCode = "AdjustByRecordNo", .TranType = "Credit", .AmountPurchase = "1,250.00",
                .AmountAuthorize = "1,252.50", .AmountGratuity = "2.50", .RecordNumber = "RN7", .RefNo = "7", .InvoiceNo = "7", .AuthCode = "123456", .OperatorID = "1"}, "1")
            ' The input 1,250.00 comes out as 1250.00, without its group separator.
            Assert.Contains("<Purchase>1250.00</Purchase>", adjust)
            Assert.Contains("<Gratuity>2.50</Gratuity>", adjust)
            Assert.Contains("<RecordNo>RN7</RecordNo>", adjust)
            Assert.Contains("<TranCode>AdjustByRecordNo</TranCode>", adjust)

            Dim void = DCDirectTransaction.DCDirectVoidByRecordNumberXml(New DatacapRequest With {.TranCode = "VoidSaleByRecordNo", .AmountPurchase = "20.00", .AmountGratuity = "3.50",
                .RecordNumber = "RN7", .InvoiceNo = "7", .RefNo = "7", .AuthCode = "123456", .AcqRefData = "K", .ProcessData = "|1", .OperatorID = "1", .TerminalId = "1"})
            ' The 20.00 sale plus the 3.50 tip gives the 23.50 taken back.
            Assert.Contains("<Purchase>23.50</Purchase>", void)
            Assert.Contains("<RecordNo>RN7</RecordNo>", void)
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

End Class
