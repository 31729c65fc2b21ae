Imports Newtonsoft.Json
Imports PosExtensions.UberEats.Models

''' <summary>
''' The Uber Eats order-details models read an order total past the 32-bit range of its e5 amount.
''' </summary>
Public Class UberEatsModelTests

    ' 25,000.00 in e5 form.
    Private Const LargeOrder As String = "{""order"":{""id"":""o1"",""payment"":{""payment_detail"":{""order_total"":{""gross"":{""amount_e5"":2500000000}}}}}}"

    <Fact>
    Public Sub DetailsInfoReadsALargeOrderTotal()
        Dim details = JsonConvert.DeserializeObject(Of UberEatsOrderDetailsInfo.Root)(LargeOrder)
        Assert.Equal(2500000000L, details.order.payment.payment_detail.order_total.gross.amount_e5)
    End Sub

    <Fact>
    Public Sub DetailsExtendedReadsALargeOrderTotal()
        Dim details = JsonConvert.DeserializeObject(Of UberEatsOrderDetailsExtended.Rootobject)(LargeOrder)
        Assert.Equal(2500000000L, details.order.payment.payment_detail.order_total.gross.amount_e5)
    End Sub

End Class
