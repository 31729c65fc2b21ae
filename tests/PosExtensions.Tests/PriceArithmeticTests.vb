' Checks arithmetic and text helpers used by ordering and settling: rounding a total to a step,
' reading item and price from a random-weight barcode, and turning number pad entries into
' currency text. It also covers rewriting SQL text and reading database values with defaults. The
' currency case pins the thread culture to invariant and restores it afterwards.
Imports System.Globalization
Imports System.Threading
Imports PosExtensions
Imports PosExtensions.Utilities

''' <summary>
''' Price, rounding and amount entry rules of the order and settle jobs.
''' </summary>
Public Class PriceArithmeticTests

    <Fact>
    Public Sub OrderTotalRoundsToTheNearestStep()
        ' A factor of 25 rounds to quarters: 7.43 becomes 7.50 and 7.37 becomes 7.25.
        Assert.Equal(7.5, MiscUtilities.RoundOrderTotalbyAmount(7.43, 25))
        Assert.Equal(7.25, MiscUtilities.RoundOrderTotalbyAmount(7.37, 25))
        ' A factor of 0 does no step rounding, yet 7.4321 still comes out at two places, 7.43.
        Assert.Equal(7.43, MiscUtilities.RoundOrderTotalbyAmount(7.4321, 0))
    End Sub

    <Fact>
    Public Sub RandomWeightBarcodeGivesItemAndPrice()
        ' Format 0 with prefix setting 0: 2 IIIII S PPPP C.
        Assert.Equal(12345, MiscUtilities.RandomWeightPlu("212345012995", 0, 0))
        ' In the layout above, 12345 is the item and PPPP = 1299 is read as cents, giving 12.99.
        ' The leading 2, the S digit and the final check digit belong to neither value.
        Assert.Equal(12.99, MiscUtilities.RandomWeightPrice("212345012995", 0, 0))
    End Sub

    <Fact>
    Public Sub NumberPadDigitsAreReadAsCents()
        Dim saved = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
            ' The whole entry 1234 is read as cents, so it becomes 12.34.
            Assert.Equal("12.34", _settleScreenClasses.CurrencyField("1234", AscW("4"c), False))
            Assert.Equal("0.05", _settleScreenClasses.CurrencyField("5", AscW("5"c), False))
            ' 48 is the character code of 0, so an entry of zero gives 0.00.
            Assert.Equal("0.00", _settleScreenClasses.CurrencyField("0", 48, False))
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    <Fact>
    Public Sub SqlCleaningDoublesQuotesBeforeTurningHashesIntoQuotes()
        ' Quotes are doubled first; turning hashes into quotes first would get those new quotes
        ' doubled as well.
        Assert.Equal("a''b 'x'", DatabaseRoutines.CleanSql("a'b #x#"))
        ' Now() is rewritten to the SQL Server function GetDate().
        Assert.Equal("Select GetDate()", DatabaseRoutines.CleanSql("Select Now()"))
    End Sub

    <Fact>
    Public Sub DatabaseValuesFallBackToTheirDefaults()
        Assert.Equal(5, Common.DbHelpers.IntOrDefault(DBNull.Value, 5))
        ' An empty string falls back to the default, which is 0 when none is passed.
        Assert.Equal(0, Common.DbHelpers.IntOrDefault(""))
        Assert.Equal(12, Common.DbHelpers.IntOrDefault("12"))
        Assert.Equal("-", Common.DbHelpers.StringOrDefault(Nothing, "-"))
    End Sub

End Class
