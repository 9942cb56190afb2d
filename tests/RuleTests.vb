Imports pRoMiSeUtil

''' <summary>
''' The calculation rules of clsUtilData that need no database: rounding types, VAT, split tables,
''' currencies and weighted discounts.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub RoundingTypesAndComputerFunctionsMapFromTheirStoredNumbers()
        ' The stored numbers 0, 6 and 13 map to their round types, and 14 gives No_Rounding.
        Assert.Equal(RoundType.No_Rounding, clsUtilData.SetRoundingTypeVariable(0))
        Assert.Equal(RoundType.Small_Quarter, clsUtilData.SetRoundingTypeVariable(6))
        Assert.Equal(RoundType.To_five_one_Decimal, clsUtilData.SetRoundingTypeVariable(13))
        Assert.Equal(RoundType.No_Rounding, clsUtilData.SetRoundingTypeVariable(14))
        ' Number 3 gives KDSFunction and 9 gives POSFunction.
        Assert.Equal(ProgramFunction.KDSFunction, clsUtilData.GetComputerPOSFunction(3))
        Assert.Equal(ProgramFunction.POSFunction, clsUtilData.GetComputerPOSFunction(9))
    End Sub

    <Fact>
    Public Sub VATIsTakenOutOfAnInclusiveAmountToTheSetDigits()
        ' The 7% is inside 100, so the VAT is 100 × 7 / 107 ≈ 6.54206. With 4 digits the result is
        ' 6.542, and with 2 digits it is 6.54.
        clsUtilData.POSNoDecimalDigitForCalculateVAT = 4
        Assert.Equal(6.542D, clsUtilData.CalculateVATForRoundingDigit(100, 7))
        clsUtilData.POSNoDecimalDigitForCalculateVAT = 2
        Assert.Equal(6.54D, clsUtilData.CalculateVATForRoundingDigit(100, 7))
        ' A setting of 0 gives the same 6.54 as two digits.
        clsUtilData.POSNoDecimalDigitForCalculateVAT = 0
        Assert.Equal(6.54D, clsUtilData.CalculateVATForRoundingDigit(100, 7))
        ' An amount of 107 at 7% gives exactly 7 VAT.
        Assert.Equal(7D, clsUtilData.CalculateVATForRoundingDigit(107, 7))
    End Sub

    <Fact>
    Public Sub SplitTablesTakeALetterBySplitNumber()
        ' Split number 2 adds the second letter, B, and 0 leaves the name unchanged.
        Assert.Equal("T5B", clsUtilData.CreateSplitTableName("T5", 2))
        Assert.Equal("T5", clsUtilData.CreateSplitTableName("T5", 0))
    End Sub

    <Fact>
    Public Sub CurrenciesConvertBothWaysByRateAndRatio()
        Dim ratio As Decimal = 0
        ' A ratio of 0 is treated as 1 and written back through the ByRef argument: 10 × 35 / 1 =
        ' 350.
        Assert.Equal(350D, clsUtilData.ConvertCurrencyToMainCurrency(10, 35, ratio))
        Assert.Equal(1D, ratio)
        ratio = 100
        ' With ratio 100, 1000 × 25 / 100 = 250. With ratio 3, 3 × 10 / 3 = 10.
        Assert.Equal(250D, clsUtilData.ConvertCurrencyToMainCurrency(1000, 25, ratio))
        Assert.Equal(10D, clsUtilData.ConvertCurrencyToMainCurrency(3, 10, 3D))
        ' The reverse divides by the rate: 350 / 35 = 10 and 75 / 7.5 = 10. A rate of 0 returns
        ' the amount unchanged.
        Assert.Equal(10D, clsUtilData.ConvertMainCurrencyToOtherCurrency(350, 35, 1))
        Assert.Equal(10D, clsUtilData.ConvertMainCurrencyToOtherCurrency(75, 7.5D, 1))
        Assert.Equal(350D, clsUtilData.ConvertMainCurrencyToOtherCurrency(350, 0, 1))
    End Sub

    <Fact>
    Public Sub CurrencyPriceIsRoundedByItsRoundTypeAndShownInItsFormat()
        Dim dtCurrency As New DataTable
        dtCurrency.Columns.Add("CurrencyRoundType", GetType(Integer))
        dtCurrency.Columns.Add("DigitForRoundingDecimal", GetType(Integer))
        dtCurrency.Columns.Add("CurrencyFormat", GetType(String))
        ' Round type 2 with 0 digits turns 12.1 into 13, and the row's format "0.00" gives
        ' "13.00".
        Dim rCurrency As DataRow = dtCurrency.Rows.Add(2, 0, "0.00")
        Assert.Equal("13.00", clsUtilData.Currency_DisplayCurrencyPriceString(12.1D, dtCurrency, rCurrency))

        rCurrency("CurrencyRoundType") = 0
        rCurrency("DigitForRoundingDecimal") = 1
        ' With no format in the row, StringFormat_Price is used, so 1234.56 at one digit becomes
        ' 1234.6 and shows as "1,234.60".
        rCurrency("CurrencyFormat") = DBNull.Value
        clsUtilData.StringFormat_Price = "#,##0.00"
        Assert.Equal("1,234.60", clsUtilData.Currency_DisplayCurrencyPriceString(1234.56D, dtCurrency, rCurrency))
    End Sub

    ''' <summary>
    ''' Attribute arguments cannot be Decimal, so prices are given as Double and converted with CDec
    ''' in the test body.
    ''' </summary>
    <Theory>
    <InlineData(RoundType.No_Rounding, 12.345, 12.35)>
    <InlineData(RoundType.Nearest_One_Baht, 12.5, 13)>
    <InlineData(RoundType.Large_One_Baht, 12.01, 13)>
    <InlineData(RoundType.Small_One_Baht, 12.99, 12)>
    <InlineData(RoundType.Nearest_Quarter, 12.13, 12.25)>
    <InlineData(RoundType.Large_Quarter, 12.01, 12.25)>
    <InlineData(RoundType.Small_Quarter, 12.49, 12.25)>
    <InlineData(RoundType.Nearest_Half, 12.74, 12.5)>
    <InlineData(RoundType.Large_Half, 12.01, 12.5)>
    <InlineData(RoundType.Small_Half, 12.99, 12.5)>
    <InlineData(RoundType.To_five, 12.5, 15)>
    <InlineData(RoundType.Top_five, 10.01, 15)>
    <InlineData(RoundType.Bottom_five, 14.99, 10)>
    <InlineData(RoundType.To_five_one_Decimal, 12.33, 12.35)>
    Public Sub RoundingPriceFollowsEachRoundType(ByVal roundingType As RoundType, ByVal price As Double, ByVal expected As Double)
        Assert.Equal(CDec(expected), pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(CDec(price), roundingType, 0, 2))
    End Sub

    <Fact>
    Public Sub WeightDiscountHasVarianceWhenWholeSharesRunOutBeforeTheLastRow()
        ' Three rows of price 1 give the rows equal weight.
        Dim dt As New DataTable
        dt.Columns.Add("Price", GetType(Decimal))
        dt.Rows.Add(1D)
        dt.Rows.Add(1D)
        dt.Rows.Add(1D)
        ' Spreading 10 over the three rows leaves a share for each row, so the result is False.
        ' With 2, whole shares run out before the third row, so the result is True.
        Assert.False(clsUtilData.IsWeightDiscountWithDecimalDigit(dt, 10, 3, "Price"))
        Assert.True(clsUtilData.IsWeightDiscountWithDecimalDigit(dt, 2, 3, "Price"))
    End Sub
End Class
