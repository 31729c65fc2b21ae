' Drives the order-delay picker through the commands its buttons bind, then checks that the order
' entry screen's current order carries the picked time of today.
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports DataService.Tests
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia

''' <summary>
''' The date and time picker that delays an order, driven through the buttons that its view binds.
''' </summary>
<Collection("Desktop")>
Public Class DateTimeSelectionViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Sub HoldOrder_DelaysTheOpenOrderToThePickedTime()
        Dim picker = ServiceReferences.DateTimeSelectionRef()
        ' StartOver with HoldOrder sets the picker up so that the final UPDATEORDER writes the
        ' picked time onto the order entry screen's current order, which is read back below.
        picker.StartOver(DateTimeSelectionCallingFunction.HoldOrder)
        picker.MonthButtonClickedCommand.Execute(Now.Month)
        picker.DayOfMonthButtonClickedCommand.Execute(Now.Day)
        picker.HourButtonClickedCommand.Execute(7)
        picker.MinuteButtonClickedCommand.Execute(30)
        ' Hour 7, minute 30 and the AM/PM button given 1 make 19:30: 7 plus 12 hours plus half an
        ' hour is the 19.5 hours added to Today below, shown as "7:30 PM".
        picker.AMPMButtonClickedCommand.Execute(1)
        picker.MainButtonClickedCommand.Execute("UPDATEORDER")

        Dim order = ServiceReferences.OrderEntryRef().CurrentOrderInfo
        Assert.True(order.DelayOrder)
        Assert.Equal(Today.AddHours(19.5), order.DelayOrderDateTime.Value)
        Assert.Equal("7:30 PM", order.DelayOrderButtonCaption)
    End Sub

End Class
