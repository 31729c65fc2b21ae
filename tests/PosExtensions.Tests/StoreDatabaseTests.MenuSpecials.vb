Imports LormeTia
Imports PosExtensions

''' <summary>
''' Menu specials on the store database: a category special, which names no menu item, is
''' listed with the other specials.
''' </summary>
Partial Public Class StoreDatabaseTests

    <Fact>
    Public Async Function CategorySpecialWithoutAnItemIsListed() As Task
        Dim specialId As Integer
        Using db As New AppDBContext()
            Dim special As New RegularMenuSpecial With {.SpecialType = 1, .MenuCategoryId = 1, .RegularItemId = Nothing, .StartTime = Today.AddHours(15), .EndTime = Today.AddHours(18), .DayOfWeek = 0, .Price = 1, .ApplyDiscountOptionals = False, .Disable = False}
            db.RegularMenuSpecials.Add(special)
            Await db.SaveChangesAsync()
            specialId = special.SpecialPriceId
        End Using

        Dim specials = Await OrderEntry.RegularMenuSpecialsList(False)

        Assert.NotNull(specials)
        Dim listed = Assert.Single(specials, Function(x) x.SpecialPriceId = specialId)
        Assert.Equal(1, listed.MenuCategoryId)
        Assert.Equal(New TimeSpan(15, 0, 0), listed.TimeSpanOn)
    End Function

End Class
