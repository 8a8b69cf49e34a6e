Imports Xunit
Imports MitMeisai

' The calculation rules the editor's rows rest on: amount rounding, tax, item numbers.
Public Class CalcRuleTests

    ''' <summary>
    ''' Each case sets the rounding mode and its expected result. Mode 1 drops the fraction (1567.8
    ''' gives 1567). Mode 2 rounds halves away from zero (1567.5 gives 1568 and -1567.5 gives
    ''' -1568). Mode 3 rounds any fraction away from zero (1567.2 gives 1568 and -1567.2 gives
    ''' -1568). Mode 0 leaves the value as it is.
    ''' </summary>
    <Theory>
    <InlineData(1, "1567.8", "1567")>
    <InlineData(2, "1567.5", "1568")>
    <InlineData(2, "-1567.5", "-1568")>
    <InlineData(3, "1567.2", "1568")>
    <InlineData(3, "-1567.2", "-1568")>
    <InlineData(3, "1567", "1567")>
    <InlineData(0, "1567.2", "1567.2")>
    Public Sub AmountRoundingFollowsTheEstimatesSetting(iHasu As Integer, szIn As String, szOut As String)
        ' Both strings are parsed with the invariant culture so that "." is always read as the
        ' decimal point, whatever the machine's culture.
        Dim cIn As Decimal = Decimal.Parse(szIn, Globalization.CultureInfo.InvariantCulture)
        Dim cOut As Decimal = Decimal.Parse(szOut, Globalization.CultureInfo.InvariantCulture)
        Assert.Equal(cOut, ModKingaku.端数処理後金額取得(cIn, iHasu))
        ' GetKingakuFromKazuTanka takes no rounding argument, so it reads this shared field, which
        ' must be set before that call. The field stays set for later tests, which is why the
        ' other tests set it themselves.
        ModTax.igHasuDecimal = iHasu
        ' Quantity × unit price and sundry rate take the same rounding.
        Assert.Equal(cOut, ModArithmetic.GetKingakuFromKazuTanka(1D, cIn))
        ' With a sundry rate of 100 percent the sundry amount is the whole input, so it comes out
        ' under the same rounding as the direct call.
        Assert.Equal(cOut, ModArithmetic.GetZappiKingaku(cIn, 100, iHasu))
    End Sub

    <Fact>
    Public Sub AmountsStayWithinTheLimits()
        ModTax.igHasuDecimal = ModTax.DECIMAL_CUT
        ' 1,000,000,000 × 1,000,000,000 goes past the amount limit, and the product comes back as
        ' 0 rather than being capped.
        Assert.Equal(Decimal.Zero, ModArithmetic.GetKingakuFromKazuTanka(1000000000D, 1000000000D))
        ' Addition stops at MAXKINGAKU and subtraction stops at MINKINGAKU instead of going past
        ' them.
        Assert.Equal(ModArithmetic.MAXKINGAKU, ModArithmetic.GetAddDecimal(ModArithmetic.MAXKINGAKU, 1D))
        Assert.Equal(ModArithmetic.MINKINGAKU, ModArithmetic.GetSubDecimal(ModArithmetic.MINKINGAKU, 1D))
        ' The margin rate is a percentage: 250 / 1000 gives 25. A zero divisor gives 0 instead of
        ' throwing.
        Assert.Equal(25D, ModArithmetic.GetArarirituDecimal(250D, 1000D))
        Assert.Equal(0D, ModArithmetic.GetArarirituDecimal(250D, 0D))
        ' 1234 × 8 % = 98.72, and cutting gives 98.
        Assert.Equal(98D, ModArithmetic.GetZappiKingaku(1234D, 8, ModTax.DECIMAL_CUT))
    End Sub

    <Fact>
    Public Sub TaxOutsideAndInsideTheAmount()
        ' 98.72 gives 98 when cut and 99 when rounded. For 1233, 98.64 is raised to 99.
        Assert.Equal(98D, ModTax.GetTaxOut(1234D, 8, ModTax.DECIMAL_CUT))
        Assert.Equal(99D, ModTax.GetTaxOut(1234D, 8, ModTax.DECIMAL_ROUND))
        Assert.Equal(99D, ModTax.GetTaxOut(1233D, 8, ModTax.DECIMAL_UP))
        ' Gross of 1000.9 at 8 % with cutting comes out as 1080.
        Assert.Equal(1080D, ModTax.GetZeikomiKingaku(1000.9D, 8, ModTax.DECIMAL_CUT))
        ' Tax held inside a gross amount is gross × rate / (100 + rate): 1080 × 8 / 108 = 80, and
        ' 1000 × 10 / 110 = 90.91, which rounds to 91.
        Assert.Equal(80D, ModTax.GetTaxIn(1080D, 8, ModTax.DECIMAL_CUT))
        Assert.Equal(91D, ModTax.GetTaxIn(1000D, 10, ModTax.DECIMAL_ROUND))
        ' Net plus the rounded tax is the gross amount.
        Assert.Equal(1000D, ModTax.GetZeinukiKingaku(1080D, 8, ModTax.DECIMAL_CUT))
        ' 1080 − 80 = 1000 and 1000 − 91 = 909.
        Assert.Equal(909D, ModTax.GetZeinukiKingaku(1000D, 10, ModTax.DECIMAL_ROUND))
        ' Rounding up moves negatives away from zero: -2.1 gives -3.
        Assert.Equal(-3D, ModTax.GetDecimalProcess(-2.1D, ModTax.DECIMAL_UP))
    End Sub

    <Fact>
    Public Sub ItemNumbersInEachFormatAndBackOff()
        ' The first argument picks the format and the second is a zero-based index. Index 0 gives
        ' "１", and index 27 gives "28" in digits or "AB" in letters (A to Z, then AA, AB).
        Assert.Equal("１．", ModItemNo.GetItemNumberFromFormat(1, 0))
        Assert.Equal("28.", ModItemNo.GetItemNumberFromFormat(2, 27))
        Assert.Equal("ＡＢ．", ModItemNo.GetItemNumberFromFormat(3, 27))
        Assert.Equal("Z．", ModItemNo.GetItemNumberFromFormat(4, 25))
        Assert.Equal("（１２）", ModItemNo.GetItemNumberFromFormat(5, 11))
        Assert.Equal("(3)", ModItemNo.GetItemNumberFromFormat(6, 2))
        Assert.Equal("（Ｂ）", ModItemNo.GetItemNumberFromFormat(7, 1))
        Assert.Equal("(AB)", ModItemNo.GetItemNumberFromFormat(8, 27))
        ' Format 0 and a negative index both give an empty string.
        Assert.Equal("", ModItemNo.GetItemNumberFromFormat(0, 3))
        Assert.Equal("", ModItemNo.GetItemNumberFromFormat(2, -1))
        ' A number the editor wrote comes off again; other leading digits stay.
        Assert.Equal("配管", ModItemNo.GetMeishoNoNumber("１２．配管"))
        Assert.Equal("Pipe", ModItemNo.GetMeishoNoNumber("12.Pipe"))
        Assert.Equal("配管", ModItemNo.GetMeishoNoNumber("ＡＢ．配管"))
        Assert.Equal("配管", ModItemNo.GetMeishoNoNumber("（１２）配管"))
        Assert.Equal("配管", ModItemNo.GetMeishoNoNumber("(AB)配管"))
        ' Leading digits with no number punctuation after them are part of the name, so "10mm" is
        ' returned whole.
        Assert.Equal("10mm", ModItemNo.GetMeishoNoNumber("10mm"))
        ' Each layer takes its own format.
        ModVariable.igRowNoFmt0 = 2
        ModVariable.igRowNoFmt1 = 6
        Assert.Equal("2.", ModItemNo.GetItemNumber(0, 1))
        Assert.Equal("(2)", ModItemNo.GetItemNumber(1, 1))
    End Sub

End Class
