Imports System.Runtime.InteropServices
Imports garleDor.Abstracts
Imports garleDor.Arguments
Imports garleDor.Interfaces
Imports garleDor.Response
Imports garleDor.Utility

Namespace Addin

''' <summary>
''' Facade of the host's order application: every call is forwarded to Master.Applications.Order.
''' </summary>
<Serializable> _
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class AddInOrderApplication
    Inherits AddInBaseApplication
    Implements IAddInOrderApplicationInterface

    ''' <summary>
    ''' A public parameterless constructor allows COM creation of this ComVisible class. The
    ''' overload taking an Object hands that value to AddInBaseApplication without inspecting it
    ''' here.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal m As Object)
        MyBase.New(m)
    End Sub

    ''' <summary>
    ''' The order data points an OrderDataPointArgument asks for.
    ''' </summary>
    Public Enum EnumOrderDatPointType
        ''' <summary>
        ''' The members take the default values 0 and 1 in declaration order, so inserting or
        ''' reordering members changes the numbers seen by COM clients and by any stored values.
        ''' </summary>
        Entry_Executed_Price
        Total_Filled_Outstanding
    End Enum

    ''' <summary>
    ''' Every method below calls this, so the order object is fetched and cast on each call and
    ''' never cached. If Master.Applications.Order does not implement
    ''' IAddInOrderApplicationInterface, the cast throws InvalidCastException. A Nothing value makes
    ''' the forwarded call fail with NullReferenceException.
    ''' </summary>
    Private Function OrderInterface() As IAddInOrderApplicationInterface
        Return CType(Master.Applications.Order, IAddInOrderApplicationInterface)
    End Function

    ''' <summary>
    ''' The facade adds no null checks or error handling. An exception raised by the host order
    ''' application passes straight through to the add-in caller.
    ''' </summary>
    Public Function GetOrderFromOrderHistory(ByVal e As OrderProxy) As Order Implements IAddInOrderApplicationInterface.GetOrderFromOrderHistory
        Return OrderInterface.GetOrderFromOrderHistory(e)
    End Function

    ''' <summary>
    ''' The neighbouring lookups take an OrderProxy, but this one takes a full Order. Either
    ''' argument is passed through as is, without being resolved here.
    ''' </summary>
    Public Function GetRootOrderPerAssociatedOrder(ByVal e As Order) As Order Implements IAddInOrderApplicationInterface.GetRootOrderPerAssociatedOrder
        Return OrderInterface.GetRootOrderPerAssociatedOrder(e)
    End Function

    Public Function GetAssociatedRootOrder(ByVal e As OrderProxy) As Order Implements IAddInOrderApplicationInterface.GetAssociatedRootOrder
        Return OrderInterface.GetAssociatedRootOrder(e)
    End Function

    Public Function GetAssociatedRelativeOrder(ByVal e As OrderProxy) As Order Implements IAddInOrderApplicationInterface.GetAssociatedRelativeOrder
        Return OrderInterface.GetAssociatedRelativeOrder(e)
    End Function

    Public Function GetAssociatedParentOrder(ByVal e As OrderProxy) As Order Implements IAddInOrderApplicationInterface.GetAssociatedParentOrder
        Return OrderInterface.GetAssociatedParentOrder(e)
    End Function

    ''' <summary>
    ''' Both strings are forwarded in the order they arrive. PlacePreparedOrderByNameIntoAccount has
    ''' the same signature shape, so calling one in place of the other compiles but reaches a
    ''' different host method.
    ''' </summary>
    Public Function PlacePreparedOrderByName(ByVal PreparedOrderName As String, ByVal AccountID As String) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlacePreparedOrderByName
        Return OrderInterface.PlacePreparedOrderByName(PreparedOrderName, AccountID)
    End Function

    Public Function PlacePreparedOrderByNameIntoAccount(ByVal PreparedOrderName As String, ByVal TargetAccountID As String) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlacePreparedOrderByNameIntoAccount
        Return OrderInterface.PlacePreparedOrderByNameIntoAccount(PreparedOrderName, TargetAccountID)
    End Function

    ''' <summary>
    ''' The Order reference is passed on as given. The facade makes no copy of it.
    ''' </summary>
    Public Function PlaceOrderIntoPreparedQueue(ByVal o As Order) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlaceOrderIntoPreparedQueue
        Return OrderInterface.PlaceOrderIntoPreparedQueue(o)
    End Function

    Public Function GetPreparedOrdersNameList(ByVal AccountID As String) As List(Of String) Implements IAddInOrderApplicationInterface.GetPreparedOrdersNameList
        Return OrderInterface.GetPreparedOrdersNameList(AccountID)
    End Function

    Public Function GetPreparedOrderByName(ByVal PreparedOrderName As String, ByVal AccountID As String) As GenericResponse(Of PreparedOrder) Implements IAddInOrderApplicationInterface.GetPreparedOrderByName
        Return OrderInterface.GetPreparedOrderByName(PreparedOrderName, AccountID)
    End Function

    ''' <summary>
    ''' Arguments arrive as account, symbol, quantity, limit price and action, and they are
    ''' forwarded in that same order. Quantity stays an Integer and the price stays a Decimal, so no
    ''' rounding or conversion happens here.
    ''' </summary>
    Public Function PlaceLimitOrder(ByVal AccountID As String, ByVal Symbol As String, ByVal qty As Integer, ByVal LimitPrice As Decimal, ByVal t As OrderBase.enumOrderAction) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlaceLimitOrder
        Return OrderInterface.PlaceLimitOrder(AccountID, Symbol, qty, LimitPrice, t)
    End Function

    ''' <summary>
    ''' This is the same as PlaceLimitOrder without the limit price. The facade does no validation
    ''' of qty, so a zero or negative value goes to the host unchanged.
    ''' </summary>
    Public Function PlaceMarketOrder(ByVal AccountID As String, ByVal Symbol As String, ByVal qty As Integer, ByVal t As OrderBase.enumOrderAction) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlaceMarketOrder
        Return OrderInterface.PlaceMarketOrder(AccountID, Symbol, qty, t)
    End Function

    ''' <summary>
    ''' LimitPrice comes before StopPrice both in this signature and in the forwarded call. Both are
    ''' Decimal, so passing them the wrong way round compiles without warning.
    ''' </summary>
    Public Function PlaceStopLimitOrder(ByVal AccountID As String, ByVal Symbol As String, ByVal qty As Integer, ByVal LimitPrice As Decimal, ByVal StopPrice As Decimal, ByVal t As OrderBase.enumOrderAction) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlaceStopLimitOrder
        Return OrderInterface.PlaceStopLimitOrder(AccountID, Symbol, qty, LimitPrice, StopPrice, t)
    End Function

    Public Function PlaceOrder(ByVal o As Order) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlaceOrder
        Return OrderInterface.PlaceOrder(o)
    End Function

    ''' <summary>
    ''' The whole list goes to the host in one call, and a single GenericResponse(Of Order) comes
    ''' back, not one response per order.
    ''' </summary>
    Public Function PlaceOrders(ByVal o As List(Of Order)) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlaceOrders
        Return OrderInterface.PlaceOrders(o)
    End Function

    ''' <summary>
    ''' The SerializationAdapter is forwarded as a whole, and the facade does not unwrap it into an
    ''' Order.
    ''' </summary>
    Public Function PlaceOrderFromAdapter(ByVal e As SerializationAdapter(Of Order)) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.PlaceOrderFromAdapter
        Return OrderInterface.PlaceOrderFromAdapter(e)
    End Function

    ''' <summary>
    ''' This takes Account objects, while the other clear methods take an account ID string or no
    ''' argument at all.
    ''' </summary>
    Public Function ClearSelectedPracticeOrdersByAccount(l As List(Of Account)) As BasicResponse Implements IAddInOrderApplicationInterface.ClearSelectedPracticeOrdersByAccount
        Return OrderInterface.ClearSelectedPracticeOrdersByAccount(l)
    End Function

    Public Function ClearPracticeOrders() As BasicResponse Implements IAddInOrderApplicationInterface.ClearPracticeOrders
        Return OrderInterface.ClearPracticeOrders()
    End Function

    Public Function ClearOrdersListPerAccount(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.ClearOrdersListPerAccount
        Return OrderInterface.ClearOrdersListPerAccount(accountID)
    End Function

    ''' <summary>
    ''' ClearOrdersListPerAccount and ClearOrdersListForAllAccounts are distinct host calls, and the
    ''' facade does not loop over accounts itself.
    ''' </summary>
    Public Function ClearOrdersListForAllAccounts() As BasicResponse Implements IAddInOrderApplicationInterface.ClearOrdersListForAllAccounts
        Return OrderInterface.ClearOrdersListForAllAccounts()
    End Function

    Public Function ClearPracticeOrdersNoAlert() As BasicResponse Implements IAddInOrderApplicationInterface.ClearPracticeOrdersNoAlert
        Return OrderInterface.ClearPracticeOrdersNoAlert()
    End Function

    ''' <summary>
    ''' The close-all variants differ only in the host method they reach. Each takes just an account
    ''' ID, and the facade applies no filtering of its own.
    ''' </summary>
    Public Function CloseAllOpenPositions(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CloseAllOpenPositions
        Return OrderInterface.CloseAllOpenPositions(accountID)
    End Function

    Public Function CloseAllSharesLong(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CloseAllSharesLong
        Return OrderInterface.CloseAllSharesLong(accountID)
    End Function

    Public Function CloseAllSharesShort(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CloseAllSharesShort
        Return OrderInterface.CloseAllSharesShort(accountID)
    End Function

    Public Function CloseAllWinners(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CloseAllWinners
        Return OrderInterface.CloseAllWinners(accountID)
    End Function

    Public Function CloseAllLosers(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CloseAllLosers
        Return OrderInterface.CloseAllLosers(accountID)
    End Function

    Public Function CancelAllOrders(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CancelAllOrders
        Return OrderInterface.CancelAllOrders(accountID)
    End Function

    ''' <summary>
    ''' CurerntTime is passed in rather than read from the clock here, so the caller decides the
    ''' reference time. The age, operator and time selector are forwarded unchanged.
    ''' </summary>
    Public Function CancelByAge(ByVal accountID As String, ByVal CurerntTime As DateTime, ByVal age As TimeSpan, ByVal o As CommonShared.EnumOperatorTypes_One_Operator, ByVal OrderTime As CommonShared.EnumOrderTimeSelector) As BasicResponse Implements IAddInOrderApplicationInterface.CancelByAge
        Return OrderInterface.CancelByAge(accountID, CurerntTime, age, o, OrderTime)
    End Function

    ''' <summary>
    ''' PriceDiff, the quote price type, the operator and the order price type are forwarded
    ''' together, and the facade does not interpret any of the enums.
    ''' </summary>
    Public Function CancelByPrice(ByVal accountID As String, ByVal PriceDiff As Decimal, ByVal From As CommonShared.EnumQuotePriceType, ByVal o As CommonShared.EnumOperatorTypes_One_Operator, ByVal OrderPriceType As CommonShared.EnumOrderPriceType) As BasicResponse Implements IAddInOrderApplicationInterface.CancelByPrice
        Return OrderInterface.CancelByPrice(accountID, PriceDiff, From, o, OrderPriceType)
    End Function

    Public Function CancelOrderInOrderListByOrderID(ByVal AccountID As String, ByVal OrderID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CancelOrderInOrderListByOrderID
        Return OrderInterface.CancelOrderInOrderListByOrderID(AccountID, OrderID)
    End Function

    ''' <summary>
    ''' This adds a CancelRootOrder flag to CancelOrderInOrderListByOrderID. The facade passes the
    ''' flag through and supplies no default.
    ''' </summary>
    Public Function CancelOrderInOrderListByOrderIDWithRootOption(ByVal AccountID As String, ByVal OrderID As String, ByVal CancelRootOrder As Boolean) As BasicResponse Implements IAddInOrderApplicationInterface.CancelOrderInOrderListByOrderIDWithRootOption
        Return OrderInterface.CancelOrderInOrderListByOrderIDWithRootOption(AccountID, OrderID, CancelRootOrder)
    End Function

    Public Function CancelOrderInOrderList(ByVal o As OrderList) As BasicResponse Implements IAddInOrderApplicationInterface.CancelOrderInOrderList
        Return OrderInterface.CancelOrderInOrderList(o)
    End Function

    Public Function CancelOrdersInOrderListBySymbol(ByVal AccountID As String, ByVal symbol As String, ByVal CancelRootOrder As Boolean) As BasicResponse Implements IAddInOrderApplicationInterface.CancelOrdersInOrderListBySymbol
        Return OrderInterface.CancelOrdersInOrderListBySymbol(AccountID, symbol, CancelRootOrder)
    End Function

    ''' <summary>
    ''' The queue cancel takes a string the parameter calls ItemGUID, while the order-list cancel
    ''' takes an OrderID. These are distinct parameters that reach distinct host methods.
    ''' </summary>
    Public Function CancelOrderInOrderQueueByOrderID(ByVal AccountID As String, ByVal ItemGUID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CancelOrderInOrderQueueByOrderID
        Return OrderInterface.CancelOrderInOrderQueueByOrderID(AccountID, ItemGUID)
    End Function

    Public Function CancelOrderInOrderQueue(ByVal o As Order) As BasicResponse Implements IAddInOrderApplicationInterface.CancelOrderInOrderQueue
        Return OrderInterface.CancelOrderInOrderQueue(o)
    End Function

    Public Function CancelAllOrdersInQueue(ByVal accountID As String) As BasicResponse Implements IAddInOrderApplicationInterface.CancelAllOrdersInQueue
        Return OrderInterface.CancelAllOrdersInQueue(accountID)
    End Function

    ''' <summary>
    ''' The predicate is handed over unchanged and is never invoked by the facade. A Nothing
    ''' delegate, or one that throws, is dealt with by the host or not at all.
    ''' </summary>
    Public Function CountOrderList(ByVal accountID As String, ByVal a As Func(Of OrderList, Boolean)) As Integer Implements IAddInOrderApplicationInterface.CountOrderList
        Return OrderInterface.CountOrderList(accountID, a)
    End Function

    Public Function GetOrderListUsingFunction(ByVal accountID As String, ByVal a As Func(Of OrderList, Boolean)) As List(Of OrderList) Implements IAddInOrderApplicationInterface.GetOrderListUsingFunction
        Return OrderInterface.GetOrderListUsingFunction(accountID, a)
    End Function

    ''' <summary>
    ''' This shares the Func(Of OrderList, Boolean) shape with CountOrderList and
    ''' GetOrderListUsingFunction. The same predicate can therefore be used to count, list and then
    ''' cancel the matching items.
    ''' </summary>
    Public Function CancelOrderUsingFunction(ByVal accountID As String, ByVal a As Func(Of OrderList, Boolean)) As BasicResponse Implements IAddInOrderApplicationInterface.CancelOrderUsingFunction
        Return OrderInterface.CancelOrderUsingFunction(accountID, a)
    End Function

    ''' <summary>
    ''' Here the predicate works on AccountPosition, not OrderList, so order-list predicates cannot
    ''' be reused for closing positions.
    ''' </summary>
    Public Function CloseAllOpenPositionsUsingFunction(ByVal accountID As String, ByVal a As Func(Of AccountPosition, Boolean)) As BasicResponse Implements IAddInOrderApplicationInterface.CloseAllOpenPositionsUsingFunction
        Return OrderInterface.CloseAllOpenPositionsUsingFunction(accountID, a)
    End Function

    ''' <summary>
    ''' Apart from the constructors, this is the only Sub in the class. Callers get no response
    ''' object to check, unlike RemoveCancelledOrders, which returns a BasicResponse.
    ''' </summary>
    Public Sub ClearCanceledOrders(ByVal accountID As String) Implements IAddInOrderApplicationInterface.ClearCanceledOrders
        OrderInterface.ClearCanceledOrders(accountID)
    End Sub

    Public Function GetOrderListOpenOrders(ByVal accountID As String) As List(Of OrderList) Implements IAddInOrderApplicationInterface.GetOrderListOpenOrders
        Return OrderInterface.GetOrderListOpenOrders(accountID)
    End Function

    Public Function GetOrderList(ByVal accountID As String) As List(Of OrderList) Implements IAddInOrderApplicationInterface.GetOrderList
        Return OrderInterface.GetOrderList(accountID)
    End Function

    ''' <summary>
    ''' The queue getters return List(Of Order), while the order-list getters return List(Of
    ''' OrderList), so queue and order-list results are different types.
    ''' </summary>
    Public Function GetOrderQueue(ByVal accountID As String) As List(Of Order) Implements IAddInOrderApplicationInterface.GetOrderQueue
        Return OrderInterface.GetOrderQueue(accountID)
    End Function

    Public Function GetOrderQueueUsingFunction(ByVal accountID As String, ByVal a As Func(Of Order, Boolean)) As List(Of Order) Implements IAddInOrderApplicationInterface.GetOrderQueueUsingFunction
        Return OrderInterface.GetOrderQueueUsingFunction(accountID, a)
    End Function

    Public Function GetOrderListItemByStatus(ByVal accountID As String, ByVal t As OrderBase.EnumOrderStatus) As List(Of OrderList) Implements IAddInOrderApplicationInterface.GetOrderListItemByStatus
        Return OrderInterface.GetOrderListItemByStatus(accountID, t)
    End Function

    ''' <summary>
    ''' This returns a list even for a single OrderID lookup, so callers have to handle zero or
    ''' several matches rather than assume exactly one.
    ''' </summary>
    Public Function GetOrderListItem(ByVal accountID As String, ByVal OrderID As String) As List(Of OrderList) Implements IAddInOrderApplicationInterface.GetOrderListItem
        Return OrderInterface.GetOrderListItem(accountID, OrderID)
    End Function

    Public Function GetAccountPositionsPerAccountID(ByVal accountID As String) As List(Of AccountPosition) Implements IAddInOrderApplicationInterface.GetAccountPositionsPerAccountID
        Return OrderInterface.GetAccountPositionsPerAccountID(accountID)
    End Function

    Public Function GetAccountPositionsPerSymbol(ByVal accountID As String, ByVal symbol As String) As List(Of AccountPosition) Implements IAddInOrderApplicationInterface.GetAccountPositionsPerSymbol
        Return OrderInterface.GetAccountPositionsPerSymbol(accountID, symbol)
    End Function

    ''' <summary>
    ''' Each tuple pairs a symbol with a long or short side. The list is forwarded as is, so an
    ''' empty list or duplicate pairs reach the host unfiltered.
    ''' </summary>
    Public Function GetAccountPositionsBySymbol(ByVal accountID As String, ByVal p As List(Of Tuple(Of String, AccountPosition.EnumLongShort))) As List(Of AccountPosition) Implements IAddInOrderApplicationInterface.GetAccountPositionsBySymbol
        Return OrderInterface.GetAccountPositionsBySymbol(accountID, p)
    End Function

    Public Function GetAccountPositionsBySymbolUsingRootOrder(ByVal accountID As String, ByVal RootOrder As Order) As List(Of AccountPosition) Implements IAddInOrderApplicationInterface.GetAccountPositionsBySymbolUsingRootOrder
        Return OrderInterface.GetAccountPositionsBySymbolUsingRootOrder(accountID, RootOrder)
    End Function

    ''' <summary>
    ''' This returns a single Decimal inside a GenericResponse. The OrderDataPointArgument is
    ''' forwarded without being inspected.
    ''' </summary>
    Public Function GetOrderDataPoint(e As OrderDataPointArgument) As GenericResponse(Of Decimal) Implements IAddInOrderApplicationInterface.GetOrderDataPoint
        Return OrderInterface.GetOrderDataPoint(e)
    End Function

    ''' <summary>
    ''' GUID comes first and AccountId second here, the reverse of account-first methods such as
    ''' CancelOrderInOrderQueueByOrderID. Both are strings, so a swap compiles unnoticed.
    ''' </summary>
    Public Function GetQueuedOrderByGUID(ByVal GUID As String, ByVal AccountId As String) As GenericResponse(Of Order) Implements IAddInOrderApplicationInterface.GetQueuedOrderByGUID
        Return OrderInterface.GetQueuedOrderByGUID(GUID, AccountId)
    End Function

    ''' <summary>
    ''' This takes no account ID, unlike ClearCanceledOrders, so its scope is decided entirely by
    ''' the host.
    ''' </summary>
    Public Function RemoveCancelledOrders() As BasicResponse Implements IAddInOrderApplicationInterface.RemoveCancelledOrders
        Return OrderInterface.RemoveCancelledOrders()
    End Function

    ''' <summary>
    ''' The reference time TimeFrom is supplied by the caller rather than read from the clock here,
    ''' so a fixed time can be passed. The symbol narrows the call alongside accountID.
    ''' </summary>
    Public Function RemoveExecutedOrdersOlderThan(ByVal accountID As String, ByVal symbol As String, ByVal TimeFrom As DateTime, ByVal t As TimeSpan) As BasicResponse Implements IAddInOrderApplicationInterface.RemoveExecutedOrdersOlderThan
        Return OrderInterface.RemoveExecutedOrdersOlderThan(accountID, symbol, TimeFrom, t)
    End Function

    ''' <summary>
    ''' This uses the same OrderList predicate shape as CancelOrderUsingFunction, so one predicate
    ''' can be passed to both calls.
    ''' </summary>
    Public Function RemoveExecutedOrdersByFunction(ByVal accountID As String, ByVal a As Func(Of OrderList, Boolean)) As BasicResponse Implements IAddInOrderApplicationInterface.RemoveExecutedOrdersByFunction
        Return OrderInterface.RemoveExecutedOrdersByFunction(accountID, a)
    End Function

End Class
End Namespace
