Imports System.Threading
Imports garleDor.Abstracts
Imports garleDor.Data
Imports garledor_linx_api_example

''' <summary>
''' The example client's jobs, each as its button's handler does it (through Form1 where the job
''' shows no dialog, else through LinxClient with the handler's own calls); connecting, events,
''' the quote and the add-ins are in LinxTests.
''' </summary>
<Collection("Platform")>
Public Class ExampleClientTests
    ''' <summary>
    ''' One PlatformFixture is shared by every class in the "Platform" collection, so the host and
    ''' its order list last beyond each test; the tests below work with differences or their own
    ''' order IDs.
    ''' </summary>
    Private ReadOnly Platform As PlatformFixture
    Private ReadOnly Practice As String = AccountBase.GetPracticeAccountIDShared

    Public Sub New(p As PlatformFixture)
        Platform = p
    End Sub

    <Fact>
    Public Sub OptionSymbolIsWrittenInOCCFormat()
        ' The root SPY is padded with spaces to six characters and prefixed with a dot; the date,
        ' C and strike digits follow unchanged.
        Assert.Equal(".SPY   160715C00213000", Form1.ConvertFromOptionSymbologyTo_OCCFormat("SPY160715C00213000"))
    End Sub

    <Fact>
    Public Sub BuyOrderWaitsUntilItIsExecuted()
        Dim c = Platform.Client()
        ' FB's bars close at 0.9 every minute (step 0 in WriteBars), so a buy limit of 1 sits
        ' above the price and the order is expected to execute.
        Dim order As New Order With {.priceType = OrderBase.EnumPriceType.Limit, .limitPrice = 1, .symbol = "FB", .orderAction = OrderBase.enumOrderAction.Buy,
            .orderType = OrderBase.EnumOrderType.Limit, .orderTerm = OrderBase.EnumOrderTerm.Open, .orderedQuantity = 1, .accountID = Practice}
        Dim placed = c.Order.PlaceOrder(order)
        Assert.False(placed.HasErrors)
        Assert.NotEmpty(placed.Data.clientOrderId)
        ' SpinUntil polls the order list until this order shows as Executed and entering a trade,
        ' and returns False after 10,000 ms, which fails the assert.
        Assert.True(SpinWait.SpinUntil(Function() c.Order.GetOrderList(order.accountID).Any(
            Function(o) o.orderId = placed.Data.orderId AndAlso o.orderStatus = OrderBase.EnumOrderStatus.Executed AndAlso o.IsEnteringTrade()), 10000))
    End Sub

    <Fact>
    Public Sub PositionsFollowTheExecutions()
        Dim c = Platform.Client()
        c.Order.PlaceOrder(PlatformFixture.MarketOrder("AAPL", OrderBase.enumOrderAction.Buy, 30))
        ' Earlier tests on the shared host may already hold AAPL, so the quantity is read after
        ' this buy and the sell is checked as a difference: with 30 held, 20 are expected.
        Dim held = c.Order.GetAccountPositionsPerAccountID("00000000").Single(Function(p) p.Symbol = "AAPL").qty
        ' The sell mixes a Market price type with a Limit order type and a limit of 70, far below
        ' AAPL's price, and is still expected to show in the position at once.
        Dim sell As New Order With {.priceType = OrderBase.EnumPriceType.Market, .limitPrice = 70.0!, .symbol = "AAPL", .orderAction = OrderBase.enumOrderAction.Sell,
            .orderType = OrderBase.EnumOrderType.Limit, .orderTerm = OrderBase.EnumOrderTerm.Open, .orderedQuantity = 10, .accountID = Practice}
        Assert.False(c.Order.PlaceOrder(sell).HasErrors)
        Dim position = c.Order.GetAccountPositionsPerAccountID(New Order().GetPracticeAccountID).Single(Function(p) p.Symbol = "AAPL")
        Assert.Equal(held - 10, position.qty)
        Assert.Equal(AccountPosition.EnumLongShort.LONG, position.longOrShort)
    End Sub

    <Fact>
    Public Sub AccountsFillTheList()
        Dim accounts = Platform.Client().Account.GetAccounts()
        ' The practice account comes first, then the line from accounts.txt; its ID "12345678" is
        ' shown as "1234-5678 : Main account".
        Assert.Equal({"0000-0000 : Practice", "1234-5678 : Main account"}, accounts.Select(Function(a) a.DisplayName).ToArray)
        Assert.Equal({"00000000", "12345678"}, accounts.Select(Function(a) a.accountID).ToArray)
    End Sub

    <Fact>
    Public Sub HistoricalDataGivesTheDaysFiveMinuteBars()
        Dim c = Platform.Client()
        Dim current = c.Data.OHLC("AAPL", HistQuoteDataBaseRequest.EnumBarInterval._5_Minute, Now)
        Dim yesterday = c.Data.OHLC("AAPL", HistQuoteDataBaseRequest.EnumBarInterval._5_Minute, CDate(Now.AddDays(-1).ToShortDateString + " 9:30:00 AM"))
        Assert.True(current.IsDataReady AndAlso yesterday.IsDataReady)
        ' 390 one-minute bars from 9:30 to 15:59 make 78 five-minute bars.
        Assert.Equal(78, current.Data.Count)
        Dim first = current.Data.First
        ' The header and yesterday's 390 rows come first in the bar file, so today's 9:30 close is
        ' 190 + 0.25 × 391 = 287.75; the bar's high is the highest of its five minutes, 190 + 0.25
        ' × 395 + 1 = 289.75. 570 minutes is 9:30.
        Assert.Equal((DateTime.Today.AddMinutes(570), 190 + 0.25 * 391, 190 + 0.25 * 395 + 1), (first.Date, first.Open, first.High))
        ' The requests are expected to leave chart files in the data folder's charts directory,
        ' which RemoveAllChartsFromDirectoryCache must empty.
        Assert.NotEmpty(Directory.GetFiles(Path.Combine(Platform.Folder, "charts")))
        c.Data.RemoveAllChartsFromDirectoryCache()
        Assert.Empty(Directory.GetFiles(Path.Combine(Platform.Folder, "charts")))
    End Sub

    <Fact>
    Public Sub OpenOrdersAreCancelledOneByOneOrAll()
        Dim c = Platform.Client()
        ' A buy limit of 0.5 stays below FB's 0.9 price, so the order is expected to stay open and
        ' cancellable; the lambda returns its ID.
        Dim waiting = Function() c.Order.PlaceOrder(New Order With {.priceType = OrderBase.EnumPriceType.LIMIT, .limitPrice = 0.5D, .symbol = "FB",
            .orderAction = OrderBase.enumOrderAction.Buy, .orderedQuantity = 1, .accountID = Practice}).Data.orderId
        ' A filled order is placed first so the cancel loop also meets an order it must skip,
        ' checked by executedPrice > 0 below.
        c.Order.PlaceOrder(PlatformFixture.MarketOrder("FB", OrderBase.enumOrderAction.Buy, 1))
        Dim one = waiting()
        For Each order In c.Order.GetOrderList("00000000")
            If order.CanCancel Then c.Order.CancelOrderInOrderList(order)
        Next
        Dim list = c.Order.GetOrderList(Practice)
        Assert.True(list.Single(Function(o) o.orderId = one).IsCancelled())
        Assert.Contains(list, Function(o) o.executedPrice > 0)
        Dim two = {waiting(), waiting()}
        c.Order.CancelAllOrders(Practice)
        Assert.All(c.Order.GetOrderList(Practice).Where(Function(o) two.Contains(o.orderId)), Sub(o) Assert.True(o.IsCancelled()))
    End Sub

    <Fact>
    Public Sub TemplateOrderIsLoadedChangedAndPlaced()
        Dim order As New Order
        Assert.True(order.LoadFromFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "templateOrder.ids_Order")))
        ' Returns the first sub-order of the given point type, or Nothing when the template has
        ' none.
        Dim point = Function(t As OrderBase.EnumOrderPointType) (From x In order.Orders Where x.OrderPointType = t).FirstOrDefault
        Assert.NotNull(point(OrderBase.EnumOrderPointType.TakeProfit))
        point(OrderBase.EnumOrderPointType.Parent).limitPrice = 59.6!
        point(OrderBase.EnumOrderPointType.StopLoss).VariablePriceOffset = -0.04!

        order.priceType = OrderBase.EnumPriceType.Market
        order.accountID = AccountBase.GetPracticeAccountIDShared
        order.BrokerID = 0
        order.routingDestination = OrderBase.EnumRoutingDestination.SmartRouting
        order.SyncOrderSymbol()
        order.ResetAllIDs()
        order.SyncOrderedQuantity()
        order.AlignAccountInfo(New Account(order.accountID, order.BrokerID))
        Dim c = Platform.Client()
        Dim before = c.Order.GetOrderList(Practice).Count
        Assert.False(c.Order.PlaceOrder(order).HasErrors)
        ' Skip(before) keeps only the entries added by this placement; four FB entries are
        ' expected, so the symbol reached every leg.
        Dim legs = c.Order.GetOrderList(Practice).Skip(before).ToList
        Assert.Equal({"FB", "FB", "FB", "FB"}, legs.Select(Function(o) o.symbol).ToArray)
    End Sub
End Class
