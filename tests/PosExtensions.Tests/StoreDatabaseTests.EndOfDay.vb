' Turns on three end-of-day summary settings, then adds an order type, a user and an unsettled
' ticket with a subtotal of 20 and a gratuity of 3. It builds the report twice, with and without
' gratuities. The helper picks one report line by its label, so each summary line can be checked
' for the total at its end.
Imports LormeTia
Imports PosExtensions

''' <summary>
''' The end-of-day report on the store database: the setting to include gratuities adds them to
''' the sales by order type, by station and by server, and leaves them out when it is off.
''' </summary>
Partial Public Class StoreDatabaseTests

    ''' <summary>
    ''' Splits the report on carriage returns and returns the one line that starts with the label.
    ''' Single throws if the label is missing or repeated.
    ''' </summary>
    Private Shared Function ReportLine(report As String, label As String) As String
        Return report.Split(vbCr).Single(Function(x) x.StartsWith(label))
    End Function

    <Fact>
    Public Async Function EndOfDaySalesByOrderTypeStationAndServerIncludeGratuitiesOnlyWhenAskedFor() As Task
        Dim userId As Integer
        Dim orderTypeId As Integer
        Using db As New AppDBContext()
            ' These boolean settings switch on the order type, station and server sections that
            ' the asserts read.
            For Each key In {"EndOfDayOrderTypeSummary", "EndOfDayTerminalSalesSummary", "EndOfDayServerSalesSummary"}
                db.BooleanSettings.Add(New LocationSettingsBoolean With {.SettingKey = key, .SettingValue = True, .Description = key, .LocationSettingsTypeId = 0})
            Next
            Dim catering As New OrderType With {.OrderType1 = "Catering", .Disable = False}
            Dim gail As New User With {.FirstName = "Gail", .LastName = "Gratuity", .LoginId = 6161, .PermissionId = 2, .Disable = False}
            db.OrderTypes.Add(catering)
            db.Users.Add(gail)
            Await db.SaveChangesAsync()
            ' SaveChangesAsync has filled in the generated ids, which the ticket below needs.
            userId = gail.UserId
            orderTypeId = catering.OrderTypeId
            ' Subtotal 20 and a gratuity of 3, nothing else.
            db.Tickets.Add(New Ticket With {.UserId = userId, .TerminalId = 61, .OrderTypeId = orderTypeId, .Guests = 1, .Subtotal = 20, .Tax1 = 0, .Tax2 = 0, .Tax3 = 0, .Discount = 0,
                           .SurchargeAmount = 0, .DeliveryCharge = 0, .GratuityAmount = 3, .Void = False, .Archived = False, .Settled = False, .DelayOrder = False,
                           .Combined = False, .Split = 1, .CustomerName = "", .Notes = ""})
            Await db.SaveChangesAsync()
        End Using

        ' Each pass builds a fresh report from the same data; only the gratuity option differs.
        For Each included In {True, False}
            Dim report = Await Manager.EndOfDay.ManagerEndOfDay.CreateEndOfDayReport(New CreateEndOfDayReportParamsDTO With {.ReportsIncludeGratuities = included})
            ' 20 plus the gratuity of 3 gives 23 when gratuities are included, and 20 otherwise,
            ' in the current culture's currency format.
            Dim total = FormatCurrency(If(included, 23.0, 20.0))
            ' The label ends with the order count in parentheses.
            Assert.EndsWith(total, ReportLine(report, "   Catering(1)"))
            ' The station line names terminal 61, the terminal of the ticket above.
            Assert.EndsWith(total, ReportLine(report, "   POS STATION 61 (1)"))
            Assert.EndsWith(total, ReportLine(report, "   Gail G(1)"))
        Next
    End Function

End Class
