Imports System.Runtime.Serialization
Imports garleDor.Abstracts
Imports garleDor.Abstracts.CommonShared
Imports garleDor.Abstracts.OrderBase
Imports garleDor.Data
Imports garleDor.Provider

Public Class ModelTests

    ''' <summary>
    ''' IsDataReady is set because positions ignore quotes without it, as PositionRecalculationRules
    ''' shows.
    ''' </summary>
    Private Shared Function NewQuote(symbol As String, last As Decimal, bid As Decimal, ask As Decimal) As Quote
        Return New Quote With {.symbol = symbol, .lastTrade = last, .bid = bid, .ask = ask, .IsDataReady = True}
    End Function

    <Fact>
    Public Sub OrderTemplateWithBracketComesBackFromItsFile()
        Dim o As New Order With {.symbol = "SPY", .orderedQuantity = 100, .priceType = EnumPriceType.LIMIT, .limitPrice = 60D}
        o.Orders.Add(New Order With {.OrderPointType = EnumOrderPointType.Parent, .limitPrice = 59.5D})
        o.Orders.Add(New Order With {.OrderPointType = EnumOrderPointType.TakeProfit, .VariablePriceOffset = 0.5D})
        o.Orders.Add(New Order With {.OrderPointType = EnumOrderPointType.StopLoss, .VariablePriceOffset = -0.25D})
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".ids_Order")
        ' Save's text is the format LoadFromFile reads back.
        IO.File.WriteAllText(file, o.Save.ToString)
        Try
            Dim t As New Order
            Assert.True(t.LoadFromFile(file))
            Assert.Equal((EnumPriceType.LIMIT, 60D), (t.priceType, t.limitPrice))
            ' The three points are expected back in the order they were added.
            Assert.Equal({EnumOrderPointType.Parent, EnumOrderPointType.TakeProfit, EnumOrderPointType.StopLoss}, t.Orders.Select(Function(c) c.OrderPointType).ToArray)
            Assert.Equal(-0.25D, t.Orders(2).VariablePriceOffset)
            t.SyncOrderSymbol()
            t.SyncOrderedQuantity()
            t.AlignAccountInfo(New Account("00000000", "0"))
            Assert.Equal(("00000000", "0"), (t.accountID, t.BrokerID))
            ' After the two Sync calls each point carries the parent's SPY and 100, which were not
            ' set on the points themselves.
            Assert.All(t.Orders, Sub(c) Assert.Equal(("SPY", 100D), (c.symbol, c.orderedQuantity)))
        Finally
            ' Removes the temp file even when an assert fails.
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub OptionSymbolIsReadIntoTheQuote()
        Dim q As New Quote
        Abstracts.Quote.ConvertFromOptionSymbology(q, "SPY160715C00213000")
        ' SPY160715C00213000 reads as root SPY, expiry 16-07-15 → 2016-07-15, C for call and
        ' strike 00213000 ÷ 1000 = 213.
        Assert.Equal(("SPY", New Date(2016, 7, 15), OptionChainBase.EnumchainType.CALL, 213D, True), (q.optionUnderlier, q.GetExpiration, q.OptionType, q.strikePrice, q.IsOption))
    End Sub

    <Fact>
    Public Sub PositionPnLFromQuoteAndAveragedOnASecondFill()
        Dim p As New AccountPosition("B1", "A1", New Quote With {.symbol = "SPY"}) With {.qty = 100, .PricePaid = 10D, .longOrShort = AccountPosition.EnumLongShort.LONG}
        p.RecaluteUsingCurrentQuote(NewQuote("SPY", 11D, 10.9D, 11.1D))
        ' Long 100 bought at 10, last 11: market value 100 × 11 = 1100, gain 100, gain percent 100
        ' ÷ 1000 = 10; the unrealized 90 matches pricing at the bid, (10.9 − 10) × 100.
        Assert.Equal((1100D, 100D, 10D, 90D), (p.marketValue, p.GainN, p.GainPCTN, p.UnrealizedGain))
        p.Append(New AccountPosition With {.qty = 50, .PricePaid = 13D})
        ' Append averages the cost: (100 × 10 + 50 × 13) ÷ 150 = 11.
        Assert.Equal((150L, 11D), (p.qty, p.PricePaid))
    End Sub

    <Fact>
    Public Sub ChainAppendsQuotesIntoBarsAndConvertsToFiveMinutes()
        Dim c As New HistoricalDataPointChain With {.Symbol = "SPY", .AppendsQuoteData = True, .BarInterval = HistQuoteDataBaseRequest.EnumBarInterval._1_Minute}
        Dim t0 As New Date(2020, 3, 2, 10, 0, 0)
        For m = 0 To 9
            ' Each minute gets two quotes: at :10 for 100 + m and at :40 for 90 + m.
            c.Append(New Quote With {.symbol = "SPY", .lastTrade = 100 + m, .DateTime = t0.AddMinutes(m).AddSeconds(10)})
            c.Append(New Quote With {.symbol = "SPY", .lastTrade = 90 + m, .DateTime = t0.AddMinutes(m).AddSeconds(40)})
        Next
        Assert.Equal(10, c.Data.Count)
        ' Bar 0 opens and peaks at 100, its first quote, then low and close are 90; its date is
        ' the minute t0 without the 10 seconds.
        Assert.Equal((100.0, 100.0, 90.0, 90.0, t0), (c.Data(0).Open, c.Data(0).High, c.Data(0).Low, c.Data(0).Close, c.Data(0).Date))
        Dim b = c.ConvertTo(HistQuoteDataBaseRequest.EnumBarInterval._5_Minute).Data.ToList
        Assert.Equal(2, b.Count)
        ' The 5-minute bars cover minutes 0–4 and 5–9; the second opens at minute 5's first quote
        ' 105, peaks at 109, ends at minute 9's last quote 99, has low 95 and is dated 10:05.
        Assert.Equal((105.0, 109.0, 95.0, 99.0, t0.AddMinutes(5)), (b(1).Open, b(1).High, b(1).Low, b(1).Close, b(1).Date))
    End Sub

    <Fact>
    Public Sub ChainIsTrimmedFromItsEndAndKnowsAFullDay()
        Dim c As New HistoricalDataPointChain
        Dim t0 As New Date(2020, 3, 2, 9, 30, 0)
        For m = 0 To 9
            c.Add(New HistoricalDataPoint(1D, 1D, 1D, 1D, 0, t0.AddMinutes(m)))
        Next
        Assert.False(c.IsFullTradingDay)
        ' Truncate(2) drops the last two bars (9:38, 9:39) and RemoveAt(1) the 9:31 bar, leaving
        ' seven.
        c.Truncate(2)
        c.RemoveAt(1)
        Assert.Equal({30, 32, 33, 34, 35, 36, 37}, c.Data.Select(Function(b) b.Date.Minute))
        ' A bar at 16:00 on the same date is expected to make the day full even though minutes are
        ' missing.
        c.Add(New HistoricalDataPoint(1D, 1D, 1D, 1D, 0, t0.Date.AddHours(16)))
        Assert.True(c.IsFullTradingDay)
    End Sub

    <Fact>
    Public Sub CandleAnalytics()
        Dim h As New HistoricalDataPoint(10D, 15D, 9D, 12D, 0, Now)
        ' Open 10, high 15, low 9, close 12: top tail 15 − 12 = 3, bottom tail 10 − 9 = 1, body 2,
        ' full range 6, bullish as close > open.
        Assert.Equal((3D, 1D, 2D, 6D, True), (h.TopTail, h.BottomTail, h.BodySize, h.FullSize, h.IsBullish))
        ' As fractions of the range: body 2/6 ≈ 0.33 > 0.3, top tail 3/6 = 0.5 not > 0.6, bottom
        ' tail 1/6 ≈ 0.17 between 0.1 and 0.2.
        Assert.True(h.HasBodyPercentage(0.3D, EnumOperatorTypes.Greater_Than))
        Assert.False(h.HasTopTailPercentage(0.6D, EnumOperatorTypes.Greater_Than))
        Assert.True(h.HasBottomTailPercentage(0.1D, 0.2D, EnumOperatorTypes.Between))
        ' Half-way up the 9–15 range is 9 + 0.5 × 6 = 12.
        Assert.Equal(12D, h.GetBarPercentage(HistoricalDataPoint.EnumCustomPercentagePricePointType.High_Low, 0.5D))
        Dim p As New HistoricalDataPoint(11D, 13D, 8D, 10D, 0, Now)
        ' The expected 6 equals this bar's high minus low (15 − 9) and 5 the previous bar's (13 −
        ' 8).
        Assert.Equal((6D, 5D), (h.GetTrueRange(p, HistoricalDataPoint.EnumTrueRangeType.CL_Minus_CH), h.GetTrueRange(p, HistoricalDataPoint.EnumTrueRangeType.PL_Minus_PH)))
    End Sub

    <Fact>
    Public Sub OrderListCancelAndEntryRules()
        Dim l = Function(s As EnumOrderStatus, a As enumOrderAction) New OrderList With {.orderStatus = s, .orderAction = a}
        Dim statuses = {EnumOrderStatus.OPEN, EnumOrderStatus.EXECUTED, EnumOrderStatus.CANCELLED, EnumOrderStatus.REJECTED}
        ' Of the four statuses only OPEN may be cancelled, and only CANCELLED counts as cancelled.
        Assert.Equal({True, False, False, False}, statuses.Select(Function(s) l(s, enumOrderAction.Buy).CanCancel))
        Assert.Equal({False, False, True, False}, statuses.Select(Function(s) l(s, enumOrderAction.Buy).IsCancelled))
        ' Buy and Sell_Short open a trade; Sell and Buy_To_Cover do not.
        Assert.Equal({True, False, True, False}, {enumOrderAction.Buy, enumOrderAction.Sell, enumOrderAction.Sell_Short, enumOrderAction.Buy_To_Cover}.Select(Function(a) l(EnumOrderStatus.EXECUTED, a).IsEnteringTrade))
    End Sub

    Private Shared Function QuoteCondition(op As EnumOperatorTypes, v1 As String, Optional v2 As String = "0") As MarketCondition
        Return New MarketCondition With {.ConditionType = MarketCondition.EnumConditionTypes.Quote, .Attribute = "lastTrade", .Operator = op, .Value1 = v1, .Value2 = v2}
    End Function

    <Fact>
    Public Sub ConditionNodeEvaluatedAgainstAQuote()
        Dim c = QuoteCondition(EnumOperatorTypes.Greater_Than, "100")
        Assert.True(c.GetConditionStatus(NewQuote("SPY", 101D, 0, 0)).Valid)
        Assert.False(c.GetConditionStatus(NewQuote("SPY", 99D, 0, 0)).Valid)
    End Sub

    <Fact>
    Public Sub ConditionTreeIsBuilt()
        Dim root As New MarketCondition With {.ConditionType = MarketCondition.EnumConditionTypes.Folder}
        Dim child = QuoteCondition(EnumOperatorTypes.Greater_Than, "100")
        Dim leaf = QuoteCondition(EnumOperatorTypes.Less_Than, "120")
        root.Add(child)
        child.Add(leaf)
        ' GetRoot climbs the parents from the leaf through child to the folder.
        Assert.Same(root, leaf.GetRoot)
        ' RealCount includes the folder itself: root, child and leaf make 3; once the leaf is set
        ' to Ignore it is left out, giving 2.
        Assert.Equal(3, root.RealCount)
        leaf.ActionType = MarketCondition.EnumActionTypes.Ignore
        Assert.Equal(2, root.RealCount)
    End Sub

    <Fact>
    Public Sub ConditionTreeIsValidatedWithItsChildren()
        Dim root = QuoteCondition(EnumOperatorTypes.Greater_Than, "100")
        root.Add(QuoteCondition(EnumOperatorTypes.Between, "1", ""))
        ' Between with an empty Value2 is invalid, so the root fails through its child; the error
        ' text names that node as #2.
        Assert.False(root.IsValid)
        Assert.Contains(root.Errors, Function(e) e.Problem.Contains("#2"))
        ' With False the child is not checked, and the root's own Greater_Than 100 is valid.
        Assert.True(root.IsValid(False))
    End Sub

    <Fact>
    Public Sub ConditionTreeSavesAndLoads()
        Dim root As New MarketCondition With {.ConditionType = MarketCondition.EnumConditionTypes.Folder, .Title = "Entry"}
        Dim child = QuoteCondition(EnumOperatorTypes.Between, "100", "110")
        child.Quote.symbol = "SPY"
        root.Add(child)
        ' The constructor taking Save's output rebuilds the whole tree.
        Dim back As New MarketCondition(root.Save)
        Assert.Equal("Entry", back.Title)
        Dim c = Assert.Single(back.Items)
        ' The loaded child's Parent points at the rebuilt root, not at the original.
        Assert.Same(back, c.Parent)
        Assert.Equal((EnumOperatorTypes.Between, "100", "110", "lastTrade", "SPY"), (c.Operator, c.Value1, c.Value2, c.Attribute, c.Quote.symbol))
    End Sub

    <Fact>
    Public Sub NewsKeywordRanksText()
        ' The trailing * lets "rate cut" match "cuts"; with BullishOrBearish left at its default
        ' the weight comes back positive.
        Assert.Equal(40D, New KeyWord With {.KeyWordStatement = "rate cut*", .Weight = 40}.RankText("Fed rate cuts expected"))
        Dim k As New KeyWord With {.KeyWordStatement = "gold|silver", .Weight = 30, .BullishOrBearish = False}
        ' | separates alternatives and matching ignores case (Silver); both words are found, yet
        ' the score is −30 once, negative because BullishOrBearish is False.
        Assert.Equal((-30D, 2), (k.RankText("Silver and gold fall"), k.Found))
        Assert.Equal(0D, k.RankText("Oil rises"))
    End Sub

    <Fact>
    Public Sub CommissionAndOrderHistoryValues()
        Dim buy As New OrderList With {.filledQuantity = 100, .orderedQuantity = 100, .executedPrice = 10D, .orderStatus = EnumOrderStatus.EXECUTED}
        Dim sell As New OrderList With {.orderAction = enumOrderAction.Sell, .filledQuantity = 100, .orderedQuantity = 100, .executedPrice = 11D}
        Dim perShare As New BrokerCommissionStructure(0.01D, 0.02D, 1D, 1.5D, True)
        ' Per share, entry is 0.01 × 100 + 1 = 2 for the buy and exit 0.02 × 100 + 1.5 = 3.5 for
        ' the sell.
        Assert.Equal((2D, 3.5D), (perShare.GetCommissionFee(buy), perShare.GetCommissionFee(sell)))
        ' Not per share, the entry rate is taken once: 0.01 + 1 = 1.01.
        Assert.Equal(1.01D, New BrokerCommissionStructure(0.01D, 0.02D, 1D, 1.5D, False).GetCommissionFee(buy))
        ' FeesAreCalculatedPerShare = 1 converts to True, giving 0.01 × 100 + 1 = 2 again.
        Assert.Equal(2D, New BrokerCommissionStructure With {.EntryFeePerShareOrContract = 0.01D, .EntryBaseFee = 1D, .FeesAreCalculatedPerShare = 1}.GetCommissionFee(buy))
        Dim hb As New OrderHistoryReference(buy), hs As New OrderHistoryReference(sell)
        ' The buy's 100 × 10 leaves as −1000, the sell brings 100 × 11 = 1100, and MarketValue
        ' stays unsigned at 1000.
        Assert.Equal((-1000D, 1100D, 1000D), (hb.GetMarketValueBasedOnEnterExit, hs.GetMarketValueBasedOnEnterExit, hb.MarketValue))
        ' The sell has equal filled and ordered quantities but no EXECUTED status, and is expected
        ' not to count as completely filled.
        Assert.Equal((True, False), (hb.IsCompletelyFilled, hs.IsCompletelyFilled))
    End Sub

    <Fact>
    Public Sub MarketMathProfitabilityAndShares()
        Assert.Equal(80D, MarketMath.Profitability(60, 200, 100))
        Dim q = NewQuote("SPY", 45D, 0, 0), dollars = MarketMath.EnumShareConversionType.By_Dollar_Amount
        Dim down = MarketMath.EnumShareConversionTypeRoundingDirection.Down, up = MarketMath.EnumShareConversionTypeRoundingDirection.Up
        ' 10000 ÷ 45 ≈ 222.2 shares; with 2 as the last argument the expected results step by
        ' hundreds, 200 rounding down and 300 up.
        Assert.Equal(200, MarketMath.ConvertShares(q, 10000, dollars, down, 2))
        Assert.Equal(300, MarketMath.ConvertShares(q, 10000, dollars, up, 2))
        ' By shares or lots, 150 is kept as given.
        Assert.Equal(150, MarketMath.ConvertShares(q, 150, MarketMath.EnumShareConversionType.By_Shares_or_Lots, up, 2))
        ' A Quote with no price is expected to give 0 shares rather than fail.
        Assert.Equal(0, MarketMath.ConvertShares(New Quote, 10000, dollars, down, 0))
        Dim modeAverage = MarketMath.EnumMathCalculationTypes.Mode_Average
        ' The first set's most frequent value, 2, is returned; with no repeated value in {1, 3, 8}
        ' the expected result is 3.
        Assert.Equal((2.0, 3.0), (MarketMath.CalcMath({1.0, 2, 2, 9, 10, 11}, modeAverage), MarketMath.CalcMath({1.0, 3, 8}, modeAverage)))
    End Sub

    <Fact>
    Public Sub MarketHoursAndPreviousTradingDay()
        Dim d As New Date(2020, 3, 2) ' a Monday
        ' 8:00 and 20:00 count as market hours; 7:59:24 and 20:00:36 do not.
        Assert.Equal({False, True, True, False}, {7.99, 8, 20, 20.01}.Select(Function(h) MarketMath.IsMarketHours(d.AddHours(h))))
        ' True skips the weekend from Monday 2 March back to Friday 28 February; False gives the
        ' calendar day before, Sunday 1 March.
        Assert.Equal(New Date(2020, 2, 28), MarketMath.GetPreviousTradingDay(d, True))
        Assert.Equal(New Date(2020, 3, 1), MarketMath.GetPreviousTradingDay(d, False))
        ' 00:05 and 00:45 share date and hour; the same time a day later does not.
        Assert.Equal((True, False), (IsSameDateHour(d.AddMinutes(5), d.AddMinutes(45)), IsSameDateHour(d, d.AddDays(1))))
    End Sub

    Private Shared Function DataContractRoundTrip(Of T)(o As T) As T
        Dim s As New DataContractSerializer(GetType(T))
        Using m As New MemoryStream
            s.WriteObject(m, o)
            ' Rewinds after writing so ReadObject starts at the first byte.
            m.Position = 0
            Return CType(s.ReadObject(m), T)
        End Using
    End Function

    <Fact>
    Public Sub OrderAndQuoteSurviveTheDataContractSerializer()
        Dim o As New Order With {.symbol = "SPY", .orderedQuantity = 5, .limitPrice = 1.25D}
        o.Quote.bid = 1.2D
        o.Orders.Add(New Order With {.OrderPointType = EnumOrderPointType.StopLoss, .stopPrice = 1D})
        Dim b = DataContractRoundTrip(o)
        Assert.Equal(("SPY", 5D, 1.25D, 1.2D), (b.symbol, b.orderedQuantity, b.limitPrice, b.Quote.bid))
        ' The stop-loss point nested in Orders and the Quote's bid come back too.
        Assert.Equal((EnumOrderPointType.StopLoss, 1D), (b.Orders.Single.OrderPointType, b.Orders.Single.stopPrice))
        Dim q = DataContractRoundTrip(NewQuote("AAPL", 150.5D, 150.4D, 150.6D))
        Assert.Equal(("AAPL", 150.5D, 150.4D, 150.6D, True), (q.symbol, q.lastTrade, q.bid, q.ask, q.IsDataReady))
    End Sub

    <Fact>
    Public Sub OptionSymbologyRules()
        Dim q As New Quote With {.symbol = "MSFT"}
        Abstracts.Quote.ConvertFromOptionSymbology(q, "MSFT")
        ' A plain symbol is not taken as an option.
        Assert.False(q.IsOption)
        Abstracts.Quote.ConvertFromOptionSymbology(q, "BRK.B170120P00150500")
        ' The root may hold a dot: BRK.B, 17-01-20 → 2017-01-20, P for put, 00150500 ÷ 1000 =
        ' 150.5.
        Assert.Equal(("BRK.B", OptionChainBase.EnumchainType.PUT, 150.5D, New Date(2017, 1, 20)), (q.optionUnderlier, q.OptionType, q.strikePrice, q.GetExpiration))
        Dim midIfOutside = EnumQuotePriceType.Mid_If_Last_is_Outside_Spread
        ' Last 12 lies outside the 10–11 spread, so the mid 10.5 is used; last 10.75 lies inside
        ' and is kept.
        Assert.Equal((10.5D, 10.75D), (NewQuote("X", 12D, 10D, 11D).GetPriceFromPriceType(midIfOutside), NewQuote("X", 10.75D, 10D, 11D).GetPriceFromPriceType(midIfOutside)))
    End Sub

    <Fact>
    Public Sub PositionRecalculationRules()
        Dim s As New AccountPosition("B1", "A1", New Quote With {.symbol = "SPY"}) With {.qty = 100, .PricePaid = 10D, .longOrShort = AccountPosition.EnumLongShort.SHORT}
        Dim up = NewQuote("SPY", 11D, 10.9D, 11.1D)
        up.Change = 1D
        s.RecaluteUsingCurrentQuote(up)
        ' Short 100 at 10: market value −1100, gain (10 − 11) × 100 = −100, −10 %; unrealized −110
        ' matches pricing at the ask, (10 − 11.1) × 100; intraday −100 is the change 1 × 100 with
        ' the short's sign.
        Assert.Equal((-1100D, -100D, -10D, -110D, -100D), (s.marketValue, s.GainN, s.GainPCTN, s.UnrealizedGain, s.GainIntradayN))
        Dim l As New AccountPosition("B1", "A1", New Quote With {.symbol = "SPY"}) With {.qty = 100, .PricePaid = 10D, .longOrShort = AccountPosition.EnumLongShort.LONG}
        l.RecaluteUsingCurrentQuote(New Quote With {.lastTrade = 11D})
        ' Without IsDataReady the quote is ignored and the values stay 0.
        Assert.Equal((0D, 0D), (l.marketValue, l.Price))
        l.RecaluteUsingCurrentQuote(New Quote With {.prevClose = 9D, .IsDataReady = True})
        ' With lastTrade 0, prevClose 9 is used: 100 × 9 = 900 and gain (9 − 10) × 100 = −100.
        Assert.Equal((900D, -100D), (l.marketValue, l.GainN))
        l.RecaluteUsingCurrentQuote(New Quote With {.lastTrade = 712345.67D, .IsDataReady = True})
        ' 712345.67 × 100 = 71,234,567 is still taken as given.
        Assert.Equal(71234567D, l.marketValue)
    End Sub

    <Fact>
    Public Sub ChainAppendRules()
        Dim c As New HistoricalDataPointChain With {.Symbol = "SPY", .AppendsQuoteData = True}
        Dim t0 As New Date(2020, 3, 2, 10, 7, 0)
        c.Append(New Quote With {.symbol = "SPY", .lastTrade = 10D, .DateTime = t0})
        c.Append(New Quote With {.symbol = "SPY", .lastTrade = 12D, .DateTime = t0.AddMinutes(-5)})
        c.Append(New Quote With {.symbol = "SPY", .lastTrade = 0D, .DateTime = t0.AddMinutes(10)})
        ' The 10:07 quote opens one bar dated 10:05 (t0 − 2 minutes); the earlier 10:02 quote at
        ' 12 is folded into it, raising the high, and the zero-price quote adds no bar.
        Assert.Equal((1, 12.0, t0.AddMinutes(-2)), (c.Data.Count, c.Data(0).High, c.Data(0).Date))
        Assert.False(c.CanAppend(New Quote With {.symbol = "QQQ", .lastTrade = 1D}))
        ' Converting up to 15 minutes gives one bar; converting to 1 minute, finer than the
        ' chain's 10:05 bar, gives none.
        Assert.Single(c.ConvertTo(HistQuoteDataBaseRequest.EnumBarInterval._15_Minute).Data)
        Assert.Empty(c.ConvertTo(HistQuoteDataBaseRequest.EnumBarInterval._1_Minute).Data)
        c.Add(Nothing)
        c.Add(New HistoricalDataPoint(1D, 1D, 1D, 1D, 0, t0))
        ' The Nothing passed to Add does not appear in Save: only the two bars are written.
        Assert.Equal(2, c.Save.Elements.Count)
    End Sub

    <Fact>
    Public Sub TickAndTimeSalesChainsTakeTheirItems()
        Assert.Equal(50, New TickChain(New TickRequest With {.Symbol = "SPY", .MaxTicks = 50}).MaxTicks)
        Dim t As New TimeSalesItemChain
        Threading.Thread.Sleep(5)
        ' The Nothing in the range is dropped: IsHealthy stays True and Save writes two items.
        t.AddRange({New TimeSalesItem, Nothing, New TimeSalesItem})
        Assert.True(t.IsHealthy)
        Assert.Equal(2, t.Save.Elements.Count)
    End Sub

    <Fact>
    Public Sub TriggerConditionsReadTheQuotePriceTheyName()
        Dim q = NewQuote("SPY", 9D, 10D, 12D)
        ' Last 9, bid 10, ask 12, mid 11: bid ≥ 10, ask 12 < 12.5, mid 11 > 10.9 and last = 9 must
        ' all hold; a failing trigger's name is the assert message.
        For Each t In {(EnumTriggerType.Bid_Greater_Or_Equal, "10"), (EnumTriggerType.Ask_Less, "12.5"), (EnumTriggerType.Mid_Greater, "10.9"), (EnumTriggerType.Last_Equal, "9")}
            ' Each trigger is split into the quote attribute it reads and the comparison operator
            ' it applies.
            Dim c As New MarketCondition With {.Attribute = MarketCondition.ConvertToQuoteAttribute(t.Item1), .Operator = MarketCondition.Convert(t.Item1), .Value1 = t.Item2}
            Assert.True(c.GetConditionStatus(q).Valid, t.Item1.ToString)
        Next
    End Sub

    <Fact>
    Public Sub ConditionBehaviourRules()
        Dim d = QuoteCondition(EnumOperatorTypes.Greater_Than, "100")
        d.ConditionValidateBehavior = MarketCondition.EnumValidationBehavior.Check_Until_Valid_Then_Disable
        ' Check_Until_Valid_Then_Disable stays enabled while invalid and disables itself on the
        ' first valid quote.
        Assert.Equal((False, True), (d.GetConditionStatus(NewQuote("SPY", 99D, 0, 0)).Valid, d.IsEnabled))
        Assert.Equal((True, False), (d.GetConditionStatus(NewQuote("SPY", 101D, 0, 0)).Valid, d.IsEnabled))
        Dim i = QuoteCondition(EnumOperatorTypes.Greater_Than, "100")
        i.ActionType = MarketCondition.EnumActionTypes.Invalid
        ' ActionType Invalid inverts the result: 99 now passes and 101 fails.
        Assert.True(i.GetConditionStatus(NewQuote("SPY", 99D, 0, 0)).Valid)
        Assert.False(i.GetConditionStatus(NewQuote("SPY", 101D, 0, 0)).Valid)
        Dim t As New MarketCondition With {.ConditionType = MarketCondition.EnumConditionTypes.Time, .TimeType = MarketCondition.EnumTimeTypes.Time_of_Day, .Operator = EnumOperatorTypes.Between, .ValueDateStart = New Date(2020, 1, 1, 9, 30, 0), .ValueDateEnd = New Date(2020, 1, 1, 16, 0, 0)}
        ' Time_of_Day compares only the time of day, so the 2020 bounds apply to a 2021 date:
        ' 10:00 is inside, 17:00 outside.
        Assert.True(t.GetConditionStatus(New Date(2021, 5, 5, 10, 0, 0)).Valid)
        Assert.False(t.GetConditionStatus(New Date(2021, 5, 5, 17, 0, 0)).Valid)
        ' Wednesdays 9:30 to 16:00, as 2020-01-01 was one: 2021-05-05 is a Wednesday, 2021-05-04 a Tuesday.
        t.TimeType = MarketCondition.EnumTimeTypes.Day_of_the_Week
        Assert.Equal({True, False}, {5, 4}.Select(Function(day) t.GetConditionStatus(New Date(2021, 5, day, 10, 0, 0)).Valid).ToArray)
        Dim failedAnd = {New KeyValuePair(Of EnumBooleanOperatorTypes, Boolean)(EnumBooleanOperatorTypes.And, False)}.ToList
        ' After an And that failed, an And_Also is not processed but an Or is.
        Assert.Equal({False, True}, {EnumBooleanOperatorTypes.And_Also, EnumBooleanOperatorTypes.Or}.Select(Function(b) MarketCondition.CanProcessType(b, failedAnd)))
    End Sub

    <Fact>
    Public Sub KeywordErrorRules()
        Dim k As New KeyWord With {.KeyWordStatement = "(", .Weight = 10}
        ' The statement "(" cannot be searched: ranking scores 0 and sets ErrorInSearch.
        Assert.Equal((0D, "Errors in keyword"), (k.RankText("a ( b"), k.ErrorInSearch))
        ' Ranking empty text scores 0, finds nothing and clears the earlier error.
        Assert.Equal((0D, 0, ""), (k.RankText(""), k.Found, k.ErrorInSearch))
        ' An error added in the ApplyRules override is expected to make IsValid False, so IsValid
        ' runs ApplyRules.
        Assert.False(New NewsSourceWithABrokenRule().IsValid)
    End Sub

    ''' <summary>
    ''' Subclassed only to add an error through the overridable ApplyRules hook.
    ''' </summary>
    Private Class NewsSourceWithABrokenRule
        Inherits NewsSource
        Public Overrides Sub ApplyRules()
            Errors.Add("Broken rule")
        End Sub
    End Class

    <Fact>
    Public Sub AccountGroupIsAGroupWhicheverConstructorMakesIt()
        Assert.Equal((True, True), (New AccountGroup().IsGroupedAccount, New AccountGroup("Swing").IsGroupedAccount))
    End Sub

End Class
