' Each test saves one row with its time fields left Nothing through a fresh context. It then loads
' the whole list through the order entry call and finds that row by its new id among the others.
Imports LormeTia
Imports PosExtensions

''' <summary>
''' Order entry lists on the store database: a combo or an active discount stored without its
''' times still loads, with the list around it.
''' </summary>
Partial Public Class StoreDatabaseTests

    <Fact>
    Public Async Function ComboWithoutTimesLoadsWithTheOtherCombos() As Task
        Dim comboId As Integer
        Using db As New AppDBContext()
            ' TimeOn and TimeOff are both Nothing, so the test passes only if loading the combos
            ' copes with a combo that has neither time.
            Dim combo As New Combo With {.Description = "LUNCH COMBO", .Disable = False, .Price = 5, .Upsize = 1, .Expires = Today.AddDays(30), .TimeOn = Nothing, .TimeOff = Nothing}
            db.Combos.Add(combo)
            Await db.SaveChangesAsync()
            comboId = combo.ComboId
        End Using

        Dim combos = Await OrderEntry.GetComboDefinitions()

        Assert.NotNull(combos)
        Assert.Contains(combos, Function(x) x.ComboId = comboId AndAlso x.Description = "LUNCH COMBO")
    End Function

    <Fact>
    Public Async Function ActiveDiscountWithoutTimesIsListedWithItsExpiryDate() As Task
        Dim discountId As Integer
        Dim endDate = Today.AddDays(10)
        Using db As New AppDBContext()
            Dim discount As New Discount With {.DiscountName = "HAPPY GUEST", .Amount = 2, .Disable = False, .OneTime = False, .EndDate = endDate, .StartTime = Nothing, .EndTime = Nothing}
            db.Discounts.Add(discount)
            Await db.SaveChangesAsync()
            discountId = discount.DiscountId
        End Using

        Dim discounts = Await OrderEntry.DiscountsAllList()

        Assert.NotNull(discounts)
        Dim listed = Assert.Single(discounts, Function(x) x.DiscountId = discountId)
        ' ToShortDateString follows the current culture, so the expected text uses the same short
        ' date form as the description built from EndDate.
        Assert.Equal("EXPIRES " & endDate.ToShortDateString, listed.DiscountExpiresDescription)
    End Function

End Class
