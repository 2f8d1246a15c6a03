' WCF and COM contract for order handling on an account: looking up orders and their root, parent
' and relative associations, keeping named prepared orders, placing limit, market, stop-limit or
' full Order objects, cancelling and clearing orders, closing positions, and reading order lists,
' the order queue and positions. Most calls are scoped by an account ID string and answer with a
' BasicResponse, or with a GenericResponse wrapping the placed Order. Order-list entries are
' OrderList items found by OrderID, while queued entries are Order objects found by GUID.
Imports System.ServiceModel
Imports garleDor.Abstracts
Imports garleDor.Arguments
Imports garleDor.Response
Imports garleDor.Utility

Namespace Interfaces
<ServiceContract()>
<System.Runtime.InteropServices.ComVisible(True)>
Public Interface IAddInOrderApplicationInterface

    <OperationContract()>
    Function GetOrderFromOrderHistory(ByVal e As OrderProxy) As Order

    ''' <summary>
    ''' Takes a full Order, while the three GetAssociated calls that follow take an OrderProxy.
    ''' </summary>
    <OperationContract()>
    Function GetRootOrderPerAssociatedOrder(ByVal e As Order) As Order

    <OperationContract()>
    Function GetAssociatedRootOrder(ByVal e As OrderProxy) As Order

    <OperationContract()>
    Function GetAssociatedRelativeOrder(ByVal e As OrderProxy) As Order

    <OperationContract()>
    Function GetAssociatedParentOrder(ByVal e As OrderProxy) As Order

    ''' <summary>
    ''' Prepared orders are looked up by name within an account; GetPreparedOrdersNameList returns
    ''' the names for one account, matching the name and account pair taken here.
    ''' </summary>
    <OperationContract()>
    Function PlacePreparedOrderByName(ByVal PreparedOrderName As String, ByVal AccountID As String) As GenericResponse(Of Order)

    ''' <summary>
    ''' Same inputs as PlacePreparedOrderByName, with the account parameter named TargetAccountID.
    ''' </summary>
    <OperationContract()>
    Function PlacePreparedOrderByNameIntoAccount(ByVal PreparedOrderName As String, ByVal TargetAccountID As String) As GenericResponse(Of Order)

    <OperationContract()>
    Function PlaceOrderIntoPreparedQueue(ByVal o As Order) As GenericResponse(Of Order)

    <OperationContract()>
    Function GetPreparedOrdersNameList(ByVal AccountID As String) As List(Of String)

    <OperationContract()>
    Function GetPreparedOrderByName(ByVal PreparedOrderName As String, ByVal AccountID As String) As GenericResponse(Of PreparedOrder)

    ''' <summary>
    ''' The three typed placers take quantity as Integer, prices as Decimal and the side as
    ''' OrderBase.enumOrderAction; PlaceStopLimitOrder needs both a limit price and a stop price.
    ''' </summary>
    <OperationContract()>
    Function PlaceLimitOrder(ByVal AccountID As String,
               ByVal Symbol As String,
               ByVal qty As Integer,
               ByVal LimitPrice As Decimal,
               ByVal t As OrderBase.enumOrderAction) As GenericResponse(Of Order)

    <OperationContract()>
    Function PlaceMarketOrder(ByVal AccountID As String,
               ByVal Symbol As String,
               ByVal qty As Integer,
               ByVal t As OrderBase.enumOrderAction) As GenericResponse(Of Order)

    <OperationContract()>
    Function PlaceStopLimitOrder(ByVal AccountID As String,
               ByVal Symbol As String,
               ByVal qty As Integer,
               ByVal LimitPrice As Decimal,
               ByVal StopPrice As Decimal,
               ByVal t As OrderBase.enumOrderAction) As GenericResponse(Of Order)

    <OperationContract()>
    Function PlaceOrder(ByVal o As Order) As GenericResponse(Of Order)

    ''' <summary>
    ''' Takes a list but answers with a single GenericResponse(Of Order), not one response per
    ''' order.
    ''' </summary>
    <OperationContract()>
    Function PlaceOrders(ByVal o As List(Of Order)) As GenericResponse(Of Order)

    <OperationContract()>
    Function PlaceOrderFromAdapter(ByVal e As SerializationAdapter(Of Order)) As GenericResponse(Of Order)

    ''' <summary>
    ''' Clearing differs by scope: the selected practice accounts passed in, all practice orders,
    ''' one account's order list, or every account's list.
    ''' </summary>
    <OperationContract()>
    Function ClearSelectedPracticeOrdersByAccount(l As List(Of Account)) As BasicResponse

    <OperationContract()>
    Function ClearPracticeOrders() As BasicResponse

    <OperationContract()>
    Function ClearOrdersListPerAccount(ByVal accountID As String) As BasicResponse

    <OperationContract()>
    Function ClearOrdersListForAllAccounts() As BasicResponse

    <OperationContract()>
    Function ClearPracticeOrdersNoAlert() As BasicResponse

    ''' <summary>
    ''' Position closers act on one account, either on all open positions or on a subset: long,
    ''' short, winning or losing.
    ''' </summary>
    <OperationContract()>
    Function CloseAllOpenPositions(ByVal accountID As String) As BasicResponse

    <OperationContract()>
    Function CloseAllSharesLong(ByVal accountID As String) As BasicResponse

    <OperationContract()>
    Function CloseAllSharesShort(ByVal accountID As String) As BasicResponse

    <OperationContract()>
    Function CloseAllWinners(ByVal accountID As String) As BasicResponse

    <OperationContract()>
    Function CloseAllLosers(ByVal accountID As String) As BasicResponse

    <OperationContract()>
    Function CancelAllOrders(ByVal accountID As String) As BasicResponse

    ''' <summary>
    ''' Takes a reference time, an age span, a one-operator comparison and which order time to use;
    ''' CancelByPrice takes a price difference, a quote price type, a comparison and which order
    ''' price to use.
    ''' </summary>
    <OperationContract()>
    Function CancelByAge(ByVal accountID As String,
                    ByVal CurerntTime As DateTime,
                    ByVal age As TimeSpan,
                    ByVal o As CommonShared.EnumOperatorTypes_One_Operator,
                    ByVal OrderTime As CommonShared.EnumOrderTimeSelector) As BasicResponse

    <OperationContract()>
    Function CancelByPrice(ByVal accountID As String,
                    ByVal PriceDiff As Decimal,
                    ByVal From As CommonShared.EnumQuotePriceType,
                    ByVal o As CommonShared.EnumOperatorTypes_One_Operator,
                    ByVal OrderPriceType As CommonShared.EnumOrderPriceType) As BasicResponse

    ''' <summary>
    ''' Cancels one OrderList entry by OrderID; the WithRootOption overload and
    ''' CancelOrdersInOrderListBySymbol add a flag for whether the root order is cancelled too.
    ''' </summary>
    <OperationContract()>
    Function CancelOrderInOrderListByOrderID(ByVal AccountID As String, ByVal OrderID As String) As BasicResponse


    <OperationContract()>
    Function CancelOrderInOrderListByOrderIDWithRootOption(ByVal AccountID As String, ByVal OrderID As String, ByVal CancelRootOrder As Boolean) As BasicResponse

    <OperationContract()>
    Function CancelOrderInOrderList(ByVal o As OrderList) As BasicResponse


    <OperationContract()>
    Function CancelOrdersInOrderListBySymbol(ByVal AccountID As String, ByVal symbol As String, ByVal CancelRootOrder As Boolean) As BasicResponse


    ''' <summary>
    ''' Despite its name this matches a queued order by ItemGUID, the same kind of key
    ''' GetQueuedOrderByGUID takes.
    ''' </summary>
    <OperationContract()>
    Function CancelOrderInOrderQueueByOrderID(ByVal AccountID As String, ByVal ItemGUID As String) As BasicResponse


    <OperationContract()>
    Function CancelOrderInOrderQueue(ByVal o As Order) As BasicResponse

    <OperationContract()>
    Function CancelAllOrdersInQueue(ByVal accountID As String) As BasicResponse


    ''' <summary>
    ''' Predicate calls take a Func(Of OrderList, Boolean) to pick entries, so one filter can be
    ''' reused to count, list, cancel and, through RemoveExecutedOrdersByFunction, remove the same
    ''' orders.
    ''' </summary>
    <OperationContract()>
    Function CountOrderList(ByVal accountID As String, ByVal a As Func(Of OrderList, Boolean)) As Integer

    <OperationContract()>
    Function GetOrderListUsingFunction(ByVal accountID As String, ByVal a As Func(Of OrderList, Boolean)) As List(Of OrderList)

    <OperationContract()>
    Function CancelOrderUsingFunction(ByVal accountID As String, ByVal a As Func(Of OrderList, Boolean)) As BasicResponse


    ''' <summary>
    ''' Here the predicate tests AccountPosition items rather than OrderList entries.
    ''' </summary>
    <OperationContract()>
    Function CloseAllOpenPositionsUsingFunction(ByVal accountID As String, ByVal a As Func(Of AccountPosition, Boolean)) As BasicResponse


    ''' <summary>
    ''' The only Sub in this contract, so callers get no response object back.
    ''' </summary>
    <OperationContract()>
    Sub ClearCanceledOrders(ByVal accountID As String)

    <OperationContract()>
    Function GetOrderListOpenOrders(ByVal accountID As String) As List(Of OrderList)

    <OperationContract()>
    Function GetOrderList(ByVal accountID As String) As List(Of OrderList)

    <OperationContract()>
    Function GetOrderQueue(ByVal accountID As String) As List(Of Order)

    <OperationContract()>
    Function GetOrderQueueUsingFunction(ByVal accountID As String, ByVal a As Func(Of Order, Boolean)) As List(Of Order)

    <OperationContract()>
    Function GetOrderListItemByStatus(ByVal accountID As String, ByVal t As OrderBase.EnumOrderStatus) As List(Of OrderList)

    ''' <summary>
    ''' Returns a list even for one OrderID, so callers must handle an empty result or several
    ''' entries.
    ''' </summary>
    <OperationContract()>
    Function GetOrderListItem(ByVal accountID As String, ByVal OrderID As String) As List(Of OrderList)

    <OperationContract()>
    Function GetAccountPositionsPerAccountID(ByVal accountID As String) As List(Of AccountPosition)

    <OperationContract()>
    Function GetAccountPositionsPerSymbol(ByVal accountID As String, ByVal symbol As String) As List(Of AccountPosition)

    ''' <summary>
    ''' Each tuple pairs a symbol with a long or short side.
    ''' </summary>
    <OperationContract()>
    Function GetAccountPositionsBySymbol(ByVal accountID As String, ByVal p As List(Of Tuple(Of String, AccountPosition.EnumLongShort))) As List(Of AccountPosition)

    <OperationContract()>
    Function GetAccountPositionsBySymbolUsingRootOrder(ByVal accountID As String, ByVal RootOrder As Order) As List(Of AccountPosition)

    <OperationContract()>
    Function GetOrderDataPoint(e As OrderDataPointArgument) As GenericResponse(Of Decimal)

    <OperationContract()>
    Function GetQueuedOrderByGUID(ByVal GUID As String, ByVal AccountId As String) As GenericResponse(Of Order)

    ''' <summary>
    ''' Takes no account ID, unlike ClearCanceledOrders; RemoveExecutedOrdersOlderThan limits
    ''' removal to one account and symbol, with a start time and a TimeSpan.
    ''' </summary>
    <OperationContract()>
    Function RemoveCancelledOrders() As BasicResponse

    <OperationContract()>
    Function RemoveExecutedOrdersOlderThan(ByVal accountID As String, ByVal symbol As String, ByVal TimeFrom As DateTime, ByVal t As TimeSpan) As BasicResponse

    <OperationContract()>
    Function RemoveExecutedOrdersByFunction(ByVal accountID As String, ByVal a As Func(Of OrderList, Boolean)) As BasicResponse

End Interface

End Namespace
