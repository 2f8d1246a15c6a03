Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports garleDor.Abstracts
Imports garleDor.Linx.API.Configuration
Imports garleDor.Linx.Client
Imports garleDor.Linx.Utility
Imports garleDor.Response

''' <summary>
''' The platform stand-in, started once on 127.0.0.1 over a data folder written here: AAPL and FB
''' one-minute bars for yesterday and today, one listed account, one good and one broken add-in.
''' </summary>
Public Class PlatformFixture
    ''' <summary>
    ''' A new folder name per run, so runs do not share bar files or add-ins.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "garleDor-" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' Field initializers run before New, so Host already holds its port when the constructor
    ''' passes it to the service host.
    ''' </summary>
    Public ReadOnly Host As String = "127.0.0.1:" & FreePort()
    Public ReadOnly Addresses As List(Of String)

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Folder, "addins"))
        WriteBars("AAPL", 190D, 0.25D)
        WriteBars("FB", 0.9D, 0D)
        File.WriteAllText(Path.Combine(Folder, "accounts.txt"), "12345678,Main account")
        ' good.dll is a copy of the assembly that defines Order, so it loads; broken.dll is plain
        ' text, and LoadAddinsIntoMemoryNamesEachFileThatFailed expects one load and one error
        ' naming it.
        File.Copy(GetType(Order).Assembly.Location, Path.Combine(Folder, "addins", "good.dll"))
        File.WriteAllText(Path.Combine(Folder, "addins", "broken.dll"), "not an assembly")
        ' Addresses holds what the host reports having opened; EveryLinxServiceOpensInAServiceHost
        ' compares it with the expected list.
        Addresses = PlatformStandIn.Program.Host(New ServiceHostConfiguration With {.Master = New PlatformStandIn.Platform(Folder), .Host = Host})
    End Sub

    ''' <summary>
    ''' Closes of base, base + step, base + 2 step, ... every minute of the two sessions.
    ''' </summary>
    Private Sub WriteBars(symbol As String, base As Decimal, [step] As Decimal)
        Dim lines As New List(Of String) From {"Date,Open,High,Low,Close,Volume"}
        For Each session In {Today.AddDays(-1), Today}
            ' i runs 0 to 389: 570 + 389 minutes is 15:59, giving 390 bars per session.
            For i = 0 To 389
                ' lines.Count includes the header, so bar indexes start at 1: yesterday runs 1 to
                ' 390 and today 391 to 780; for AAPL today's last close is 190 + 0.25 × 780 = 385
                ' and yesterday's 190 + 0.25 × 390 = 287.5.
                Dim c = base + [step] * lines.Count
                ' Open and Close share {1}, High is close + 1 and Low close − 0.1, volume 100; the
                ' invariant culture keeps "." as decimal separator on any machine.
                lines.Add(String.Format(Globalization.CultureInfo.InvariantCulture, "{0:yyyy-MM-dd HH:mm},{1},{2},{3},{1},100", session.AddMinutes(570 + i), c, c + 1, c - 0.1D))
            Next
        Next
        File.WriteAllLines(Path.Combine(Folder, symbol & ".csv"), lines)
    End Sub

    Public Shared Function FreePort() As Integer
        ' Port 0 lets the OS pick a free loopback port; it is read, then the listener is stopped
        ' so the host or a test can bind the port itself.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>
    ''' A client as the example makes one: created, then pointed at the host.
    ''' </summary>
    Public Function Client() As LinxClient
        Dim c As New LinxClient
        c.Configuration.Host = Host
        Return c
    End Function

    Public Shared Function MarketOrder(symbol As String, action As OrderBase.enumOrderAction, qty As Integer) As Order
        Return New Order With {.symbol = symbol, .orderAction = action, .priceType = OrderBase.EnumPriceType.MARKET, .orderedQuantity = qty, .accountID = AccountBase.GetPracticeAccountIDShared}
    End Function
End Class

''' <summary>
''' xUnit creates one PlatformFixture for all classes marked Collection("Platform") and runs those
''' classes one after another, not in parallel.
''' </summary>
<CollectionDefinition("Platform")>
Public Class PlatformCollection
    Implements ICollectionFixture(Of PlatformFixture)
End Class

<Collection("Platform")>
Public Class LinxTests
    Private ReadOnly Platform As PlatformFixture

    Public Sub New(p As PlatformFixture)
        Platform = p
    End Sub

    <Fact>
    Public Sub EveryLinxServiceOpensInAServiceHost()
        Dim c As New LinxServiceConfigurationBase With {.Host = Platform.Host}
        Dim services = {GetType(garleDor.Addin.AddInAccountApplication), GetType(garleDor.Addin.AddInDataApplication), GetType(garleDor.Addin.AddInMessagingApplication),
            GetType(garleDor.Addin.AddInMonitorApplication), GetType(garleDor.Addin.AddInOrderApplication), GetType(garleDor.Addin.AddInSystemInfoApplication), GetType(garleDor.Addin.AddInUIApplication)}
        ' Both sides are sorted so only the set of seven addresses counts, not the order the host
        ' opened them in.
        Assert.Equal(services.Select(Function(t) LinxUtility.GetServiceFullAddress(c, t)).OrderBy(Function(a) a), Platform.Addresses.OrderBy(Function(a) a))
    End Sub

    <Fact>
    Public Sub PingReachesThePlatformOnlyWhereItListens()
        Dim c = Platform.Client()
        Assert.False(c.SystemInfo.Ping().HasErrors)
        ' A freshly freed port with nothing listening: Ping is expected to throw, not to return a
        ' response with errors.
        c.Configuration.Host = "127.0.0.1:" & PlatformFixture.FreePort()
        Assert.ThrowsAny(Of Exception)(Function() c.SystemInfo.Ping())
    End Sub

    <Fact>
    Public Sub PlacedOrdersStandInTheOrderListOrComeBackWithErrors()
        Dim c = Platform.Client()
        Dim placed = c.Order.PlaceOrder(PlatformFixture.MarketOrder("AAPL", OrderBase.enumOrderAction.Buy, 5))
        Assert.False(placed.HasErrors)
        Dim entry = c.Order.GetOrderList(AccountBase.GetPracticeAccountIDShared).Single(Function(o) o.orderId = placed.Data.orderId)
        Assert.Equal(OrderBase.EnumOrderStatus.EXECUTED, entry.orderStatus)
        ' A market order is expected to fill at the quote's last trade, 385 for AAPL from the bar
        ' file.
        Assert.Equal(c.Data.Quote("AAPL").lastTrade, entry.executedPrice)
        Assert.Equal(5D, entry.filledQuantity)

        ' Empty symbol, zero quantity and an unknown account come back as errors in the response
        ' rather than as an exception.
        Dim wrong = c.Order.PlaceOrder(New Order With {.symbol = "", .orderedQuantity = 0, .accountID = "99999999"})
        Assert.True(wrong.HasErrors)
    End Sub

    <Fact>
    Public Sub QuoteReachesTheClientWhole()
        Dim q = Platform.Client().Data.Quote("AAPL")
        Assert.True(q.IsDataReady)
        ' 385 is today's last AAPL close and 287.5 yesterday's last, from the indexes WriteBars
        ' gives the rows.
        Assert.Equal(("AAPL", 190D + 0.25D * 780, 190D + 0.25D * 390), (q.symbol, q.lastTrade, q.prevClose))
        ' NONE has no bar file in the folder, and its quote is expected not to be ready.
        Assert.False(Platform.Client().Data.Quote("NONE").IsDataReady)
    End Sub

    <Fact>
    Public Sub OrderEventsReachSubscribersOnly()
        Dim c = Platform.Client()
        Dim placed As New List(Of String)
        AddHandler c.OnOrderPlacedEvent, Sub(e) placed.Add(e.Data.orderId)
        Assert.True(c.Monitor.SubscribeToEvents().Data)
        Dim first = c.Order.PlaceOrder(PlatformFixture.MarketOrder("FB", OrderBase.enumOrderAction.Buy, 1)).Data.orderId
        Assert.True(SpinWait.SpinUntil(Function() placed.Contains(first), 10000))
        Assert.True(c.Monitor.UnSubscribeToEvents().Data)
        Dim second = c.Order.PlaceOrder(PlatformFixture.MarketOrder("FB", OrderBase.enumOrderAction.Buy, 1)).Data.orderId
        ' After unsubscribing there is no event to wait for, so a fixed pause gives a late event
        ' time to arrive before its absence is checked.
        Thread.Sleep(1500)
        Assert.DoesNotContain(second, placed)
    End Sub

    <Fact>
    Public Sub LoadAddinsIntoMemoryNamesEachFileThatFailed()
        Dim r = Platform.Client().LoadAddinsIntoMemory
        ' Data holds one entry, for good.dll; the single error's Problem text must name
        ' broken.dll.
        Assert.Single(r.Data)
        Assert.Contains("broken.dll", r.Errors.Single.Problem)
    End Sub
End Class
