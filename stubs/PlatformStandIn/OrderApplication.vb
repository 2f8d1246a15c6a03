' Stand-in for the garleDor trading platform's order application: keeps each account's order list
' in memory and executes orders against the latest price of the data folder's bars.
Imports garleDor.Abstracts
Imports garleDor.Arguments
Imports garleDor.Interfaces
Imports garleDor.Response
Imports garleDor.Utility

Public Class OrderApplication
    Implements IAddInOrderApplicationInterface

    Private ReadOnly Platform As Platform
    Private ReadOnly Accounts As AccountApplication
    Private ReadOnly Monitor As MonitorApplication
    Private ReadOnly OrderList As New List(Of OrderList)
    Private LastOrderID As Integer

    Public Sub New(p As Platform, a As AccountApplication, m As MonitorApplication)
        Platform = p
        Accounts = a
        Monitor = m
    End Sub

    ''' <summary>
    ''' Checks the order, then places it and the child orders of its bracket (each in the order's
    ''' account, symbol and quantity) into the account's order list.
    ''' </summary>
    Public Function PlaceOrder(ByVal o As Order) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlaceOrder
        Dim r As New GenericResponse(Of Order)(o)
        If o.symbol = Nothing OrElse o.symbol.Trim = "" Then r.Errors.Add("Order : symbol is empty.")
        If o.orderedQuantity <= 0 Then r.Errors.Add("Order : quantity must be above zero.")
        If Accounts.GetAccount(o.accountID) Is Nothing Then r.Errors.Add("Order : unknown account " & o.accountID & ".")
        If r.HasErrors Then Return r
        o.SyncOrderSymbol()
        o.SyncOrderedQuantity()
        SyncLock OrderList
            Place(o, o)
        End SyncLock
        Return r
    End Function

    Private Sub Place(o As Order, root As Order)
        o.accountID = root.accountID
        o.BrokerID = AccountApplication.BrokerID
        LastOrderID += 1
        o.orderId = CStr(LastOrderID)
        If o.clientOrderId = Nothing Then o.ReIssueClientID()
        Dim entry As New OrderList(o.Save) With {.orderStatus = OrderBase.EnumOrderStatus.OPEN, .orderPlacedTime = Now}
        OrderList.Add(entry)
        Monitor.Publish(Sub(c, e) c.Send_OrderPlacedEvent(e), entry)
        Execute(entry)
        o.orderStatus = entry.orderStatus
        For Each child In o.Orders
            Place(child, root)
        Next
    End Sub

    ''' <summary>
    ''' A market order executes at once at the latest price; a limit order once the price has
    ''' reached its limit, a stop order once it has reached its stop. One that can never execute
    ''' (no market data for the symbol, no limit or stop price) is rejected.
    ''' </summary>
    Private Sub Execute(e As OrderList)
        Dim q = Platform.GetQuote(e.symbol)
        Dim buying = e.orderAction = OrderBase.enumOrderAction.Buy OrElse e.orderAction = OrderBase.enumOrderAction.Buy_To_Cover
        Dim reached As Boolean
        Select Case e.priceType
            Case OrderBase.EnumPriceType.LIMIT
                reached = If(buying, q.lastTrade <= e.limitPrice, q.lastTrade >= e.limitPrice)
                If e.limitPrice <= 0 Then q.IsDataReady = False
            Case OrderBase.EnumPriceType.STOP
                reached = If(buying, q.lastTrade >= e.stopPrice, q.lastTrade <= e.stopPrice)
                If e.stopPrice <= 0 Then q.IsDataReady = False
            Case Else
                reached = True
        End Select
        If Not q.IsDataReady Then
            e.orderStatus = OrderBase.EnumOrderStatus.REJECTED
            Monitor.Publish(Sub(c, x) c.Send_OrderRejectedEvent(x), e)
        ElseIf reached Then
            e.orderStatus = OrderBase.EnumOrderStatus.EXECUTED
            e.executedPrice = q.lastTrade
            e.filledQuantity = e.orderedQuantity
            e.orderExecutedTime = Now
        End If
    End Sub

    ''' <summary>
    ''' The account's orders, after the open ones were checked against the latest prices.
    ''' </summary>
    Public Function GetOrderList(ByVal accountID As String) As List(Of OrderList) Implements IAddInOrderApplicationInterface.GetOrderList
        SyncLock OrderList
            OrderList.Where(Function(o) o.CanCancel).ToList.ForEach(AddressOf Execute)
            Return OrderList.Where(Function(o) CommonShared.StringEquals(o.accountID, accountID)).ToList
        End SyncLock
    End Function

    Public Function CancelOrderInOrderList(ByVal o As OrderList) As BasicResponse Implements IAddInOrderApplicationInterface.CancelOrderInOrderList
        Dim r As New BasicResponse
        SyncLock OrderList
            Dim entry = OrderList.FirstOrDefault(Function(x) x.orderId = o.orderId AndAlso CommonShared.StringEquals(x.accountID, o.accountID))
            If entry Is Nothing OrElse Not entry.CanCancel Then
                r.Errors.Add("Order : no open order " & o.orderId & " in account " & o.accountID & ".")
            Else
                Cancel(entry)
            End If
        End SyncLock
        Return r
    End Function

    Public Function CancelAllOrders(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CancelAllOrders
        SyncLock OrderList
            OrderList.Where(Function(o) o.CanCancel AndAlso CommonShared.StringEquals(o.accountID, accountID)).ToList.ForEach(AddressOf Cancel)
        End SyncLock
        Return New BasicResponse
    End Function

    Private Sub Cancel(e As OrderList)
        e.orderStatus = OrderBase.EnumOrderStatus.CANCELLED
        Monitor.Publish(Sub(c, x) c.Send_OrderCancelledEvent(x), e)
    End Sub

    ''' <summary>
    ''' The account's positions, built from its executions: entering orders open or add to a
    ''' position, exiting ones reduce or close it; each valued at the latest quote.
    ''' </summary>
    Public Function GetAccountPositionsPerAccountID(ByVal accountID As String) As List(Of AccountPosition) Implements IAddInOrderApplicationInterface.GetAccountPositionsPerAccountID
        Dim positions As New List(Of AccountPosition)
        Dim quotes As New Dictionary(Of String, Quote)(StringComparer.OrdinalIgnoreCase)
        Dim quoteOf = Function(symbol As String) As Quote
                          If Not quotes.ContainsKey(symbol) Then quotes(symbol) = Platform.GetQuote(symbol)
                          Return quotes(symbol)
                      End Function
        For Each e In GetOrderList(accountID).Where(Function(o) o.orderStatus = OrderBase.EnumOrderStatus.EXECUTED).OrderBy(Function(o) o.orderExecutedTime)
            Dim p As New AccountPosition(e.BrokerID, e.accountID, quoteOf(e.symbol)) With {.qty = CLng(e.filledQuantity), .PricePaid = e.executedPrice}
            p.SetLongShort(e.IsSoldShort)
            Dim held = positions.FirstOrDefault(Function(x) x.IsTheSame(p))
            If e.IsEnteringTrade Then
                If held Is Nothing Then positions.Add(p) Else held.Append(p)
            ElseIf held IsNot Nothing Then
                If p.qty >= held.qty Then positions.Remove(held) Else held.qty -= p.qty
            End If
        Next
        positions.ForEach(Sub(p) p.RecaluteUsingCurrentQuote(quoteOf(p.Symbol)))
        Return positions
    End Function

    ' What no job of the example calls is not part of this stand-in.

    Public Function GetOrderFromOrderHistory(ByVal e As OrderProxy) As Order Implements IAddInOrderApplicationInterface.GetOrderFromOrderHistory
        Throw New NotSupportedException()
    End Function

    Public Function GetRootOrderPerAssociatedOrder(ByVal e As Order) As Order Implements IAddInOrderApplicationInterface.GetRootOrderPerAssociatedOrder
        Throw New NotSupportedException()
    End Function

    Public Function GetAssociatedRootOrder(ByVal e As OrderProxy) As Order Implements IAddInOrderApplicationInterface.GetAssociatedRootOrder
        Throw New NotSupportedException()
    End Function

    Public Function GetAssociatedRelativeOrder(ByVal e As OrderProxy) As Order Implements IAddInOrderApplicationInterface.GetAssociatedRelativeOrder
        Throw New NotSupportedException()
    End Function

    Public Function GetAssociatedParentOrder(ByVal e As OrderProxy) As Order Implements IAddInOrderApplicationInterface.GetAssociatedParentOrder
        Throw New NotSupportedException()
    End Function

    Public Function PlacePreparedOrderByName(ByVal PreparedOrderName As String, ByVal AccountID As String) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlacePreparedOrderByName
        Throw New NotSupportedException()
    End Function

    Public Function PlacePreparedOrderByNameIntoAccount(ByVal PreparedOrderName As String, ByVal TargetAccountID As String) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlacePreparedOrderByNameIntoAccount
        Throw New NotSupportedException()
    End Function

    Public Function PlaceOrderIntoPreparedQueue(ByVal o As Order) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlaceOrderIntoPreparedQueue
        Throw New NotSupportedException()
    End Function

    Public Function GetPreparedOrdersNameList(ByVal AccountID As String) As List(Of String) Implements IAddInOrderApplicationInterface.GetPreparedOrdersNameList
        Throw New NotSupportedException()
    End Function

    Public Function GetPreparedOrderByName(ByVal PreparedOrderName As String, ByVal AccountID As String) As GenericResponse(Of PreparedOrder) Implements IAddInOrderApplicationInterface.GetPreparedOrderByName
        Throw New NotSupportedException()
    End Function

    Public Function PlaceLimitOrder(ByVal AccountID As String, ByVal Symbol As String, ByVal qty As Integer, ByVal LimitPrice As Decimal, ByVal t As OrderBase.enumOrderAction) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlaceLimitOrder
        Throw New NotSupportedException()
    End Function

    Public Function PlaceMarketOrder(ByVal AccountID As String, ByVal Symbol As String, ByVal qty As Integer, ByVal t As OrderBase.enumOrderAction) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlaceMarketOrder
        Throw New NotSupportedException()
    End Function

    Public Function PlaceStopLimitOrder(ByVal AccountID As String, ByVal Symbol As String, ByVal qty As Integer, ByVal LimitPrice As Decimal, ByVal StopPrice As Decimal, ByVal t As OrderBase.enumOrderAction) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlaceStopLimitOrder
        Throw New NotSupportedException()
    End Function

    Public Function PlaceOrders(ByVal o As List(Of Order)) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlaceOrders
        Throw New NotSupportedException()
    End Function

    Public Function PlaceOrderFromAdapter(ByVal e As SerializationAdapter(Of Order)) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlaceOrderFromAdapter
        Throw New NotSupportedException()
    End Function

    Public Function ClearSelectedPracticeOrdersByAccount(l As List(Of Account)) As BasicResponse Implements IAddInOrderApplicationInterface.ClearSelectedPracticeOrdersByAccount
        Throw New NotSupportedException()
    End Function

    Public Function ClearPracticeOrders() As BasicResponse Implements IAddInOrderApplicationInterface.ClearPracticeOrders
        Throw New NotSupportedException()
    End Function

    Public Function ClearOrdersListPerAccount(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.ClearOrdersListPerAccount
        Throw New NotSupportedException()
    End Function

    Public Function ClearOrdersListForAllAccounts() As BasicResponse Implements IAddInOrderApplicationInterface.ClearOrdersListForAllAccounts
        Throw New NotSupportedException()
    End Function

    Public Function ClearPracticeOrdersNoAlert() As BasicResponse Implements IAddInOrderApplicationInterface.ClearPracticeOrdersNoAlert
        Throw New NotSupportedException()
    End Function

    Public Function CloseAllOpenPositions(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CloseAllOpenPositions
        Throw New NotSupportedException()
    End Function

    Public Function CloseAllSharesLong(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CloseAllSharesLong
        Throw New NotSupportedException()
    End Function

    Public Function CloseAllSharesShort(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CloseAllSharesShort
        Throw New NotSupportedException()
    End Function

    Public Function CloseAllWinners(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CloseAllWinners
        Throw New NotSupportedException()
    End Function

    Public Function CloseAllLosers(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CloseAllLosers
        Throw New NotSupportedException()
    End Function

    Public Function CancelByAge(ByVal accountID As String, ByVal CurerntTime As DateTime, ByVal age As TimeSpan, ByVal o As CommonShared.EnumOperatorTypes_One_Operator, ByVal OrderTime As CommonShared.EnumOrderTimeSelector) As BasicResponse Implements IAddInOrderApplicationInterface.CancelByAge
        Throw New NotSupportedException()
    End Function

    Public Function CancelByPrice(ByVal accountID As String, ByVal PriceDiff As Decimal, ByVal From As CommonShared.EnumQuotePriceType, ByVal o As CommonShared.EnumOperatorTypes_One_Operator, ByVal OrderPriceType As CommonShared.EnumOrderPriceType) As BasicResponse Implements IAddInOrderApplicationInterface.CancelByPrice
        Throw New NotSupportedException()
    End Function

    Public Function CancelOrderInOrderListByOrderID(ByVal AccountID As String, ByVal OrderID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CancelOrderInOrderListByOrderID
        Throw New NotSupportedException()
    End Function

    Public Function CancelOrderInOrderListByOrderIDWithRootOption(ByVal AccountID As String, ByVal OrderID As String, ByVal CancelRootOrder As Boolean) As BasicResponse Implements IAddInOrderApplicationInterface.CancelOrderInOrderListByOrderIDWithRootOption
        Throw New NotSupportedException()
    End Function

    Public Function CancelOrdersInOrderListBySymbol(ByVal AccountID As String, ByVal symbol As String, ByVal CancelRootOrder As Boolean) As BasicResponse Implements IAddInOrderApplicationInterface.CancelOrdersInOrderListBySymbol
        Throw New NotSupportedException()
    End Function

    Public Function CancelOrderInOrderQueueByOrderID(ByVal AccountID As String, ByVal ItemGUID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CancelOrderInOrderQueueByOrderID
        Throw New NotSupportedException()
    End Function

    Public Function CancelOrderInOrderQueue(ByVal o As Order) As BasicResponse Implements IAddInOrderApplicationInterface.CancelOrderInOrderQueue
        Throw New NotSupportedException()
    End Function

    Public Function CancelAllOrdersInQueue(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CancelAllOrdersInQueue
        Throw New NotSupportedException()
    End Function

    Public Function CountOrderList(ByVal accountID As String, ByVal a As Func(Of OrderList, Boolean)) As Integer Implements IAddInOrderApplicationInterface.CountOrderList
        Throw New NotSupportedException()
    End Function

    Public Function GetOrderListUsingFunction(ByVal accountID As String, ByVal a As Func(Of OrderList, Boolean)) As List(Of OrderList) Implements IAddInOrderApplicationInterface.GetOrderListUsingFunction
        Throw New NotSupportedException()
    End Function

    Public Function CancelOrderUsingFunction(ByVal accountID As String, ByVal a As Func(Of OrderList, Boolean)) As BasicResponse Implements IAddInOrderApplicationInterface.CancelOrderUsingFunction
        Throw New NotSupportedException()
    End Function

    Public Function CloseAllOpenPositionsUsingFunction(ByVal accountID As String, ByVal a As Func(Of AccountPosition, Boolean)) As BasicResponse Implements IAddInOrderApplicationInterface.CloseAllOpenPositionsUsingFunction
        Throw New NotSupportedException()
    End Function

    Public Sub ClearCanceledOrders(ByVal accountID As String) Implements IAddInOrderApplicationInterface.ClearCanceledOrders
        Throw New NotSupportedException()
    End Sub

    Public Function GetOrderListOpenOrders(ByVal accountID As String) As List(Of OrderList) Implements IAddInOrderApplicationInterface.GetOrderListOpenOrders
        Throw New NotSupportedException()
    End Function

    Public Function GetOrderQueue(ByVal accountID As String) As List(Of Order) Implements IAddInOrderApplicationInterface.GetOrderQueue
        Throw New NotSupportedException()
    End Function

    Public Function GetOrderQueueUsingFunction(ByVal accountID As String, ByVal a As Func(Of Order, Boolean)) As List(Of Order) Implements IAddInOrderApplicationInterface.GetOrderQueueUsingFunction
        Throw New NotSupportedException()
    End Function

    Public Function GetOrderListItemByStatus(ByVal accountID As String, ByVal t As OrderBase.EnumOrderStatus) As List(Of OrderList) Implements IAddInOrderApplicationInterface.GetOrderListItemByStatus
        Throw New NotSupportedException()
    End Function

    Public Function GetOrderListItem(ByVal accountID As String, ByVal OrderID As String) As List(Of OrderList) Implements IAddInOrderApplicationInterface.GetOrderListItem
        Throw New NotSupportedException()
    End Function

    Public Function GetAccountPositionsPerSymbol(ByVal accountID As String, ByVal symbol As String) As List(Of AccountPosition) Implements IAddInOrderApplicationInterface.GetAccountPositionsPerSymbol
        Throw New NotSupportedException()
    End Function

    Public Function GetAccountPositionsBySymbol(ByVal accountID As String, ByVal p As List(Of Tuple(Of String, AccountPosition.EnumLongShort))) As List(Of AccountPosition) Implements IAddInOrderApplicationInterface.GetAccountPositionsBySymbol
        Throw New NotSupportedException()
    End Function

    Public Function GetAccountPositionsBySymbolUsingRootOrder(ByVal accountID As String, ByVal RootOrder As Order) As List(Of AccountPosition) Implements IAddInOrderApplicationInterface.GetAccountPositionsBySymbolUsingRootOrder
        Throw New NotSupportedException()
    End Function

    Public Function GetOrderDataPoint(e As OrderDataPointArgument) As GenericResponse(Of Decimal) Implements IAddInOrderApplicationInterface.GetOrderDataPoint
        Throw New NotSupportedException()
    End Function

    Public Function GetQueuedOrderByGUID(ByVal GUID As String, ByVal AccountId As String) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.GetQueuedOrderByGUID
        Throw New NotSupportedException()
    End Function

    Public Function RemoveCancelledOrders() As BasicResponse Implements IAddInOrderApplicationInterface.RemoveCancelledOrders
        Throw New NotSupportedException()
    End Function

    Public Function RemoveExecutedOrdersOlderThan(ByVal accountID As String, ByVal symbol As String, ByVal TimeFrom As DateTime, ByVal t As TimeSpan) As BasicResponse Implements IAddInOrderApplicationInterface.RemoveExecutedOrdersOlderThan
        Throw New NotSupportedException()
    End Function

    Public Function RemoveExecutedOrdersByFunction(ByVal accountID As String, ByVal a As Func(Of OrderList, Boolean)) As BasicResponse Implements IAddInOrderApplicationInterface.RemoveExecutedOrdersByFunction
        Throw New NotSupportedException()
    End Function

End Class
