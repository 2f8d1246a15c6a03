Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices

Namespace Abstracts
''' <summary>
''' What an order and an order-list entry share: the instrument, the side, the pricing and the
''' status, and the enumerations that describe them.
''' </summary>
<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
<Bindable(True)>
Public Class OrderBase
    Inherits OrderBaseSupersub

#Region "Enums"
    Public Enum EnumPriceType
        MARKET = 0
        LIMIT
        [STOP]
        STOP_LIMIT
        MARKET_ON_CLOSE
        LIMIT_AT_ASK
        LIMIT_AT_BID
        LIMIT_AT_PRICE
        LIMIT_AT_MID
        LIMIT_AT_OPEN
        LIMIT_AT_PREVIOUS_CLOSE
        LIMIT_AT_EXECUTED_ORDER_PRICE
        STOP_AT_ASK
        STOP_AT_BID
        STOP_AT_MID
        STOP_AT_PRICE
        STOP_LIMIT_AT_ASK
        STOP_LIMIT_AT_BID
        STOP_LIMIT_OFFSET
        STOP_AT_EXECUTED_ORDER_PRICE
        Stop_at_Executed_Order_Price_Triggered_By_ASK
        Stop_at_Executed_Order_Price_Triggered_By_MID
        Stop_at_Executed_Order_Price_Triggered_By_BID
        STOP_SEND_DIRECT_TO_BROKER
        NET_CREDIT
        NET_DEBIT
        NET_EVEN
    End Enum

    Public Enum enumOrderAction
        Buy = 0
        Sell = 1
        Sell_Short = 2
        Buy_To_Cover = 3
    End Enum

    Public Enum EnumOrderType
        Market = 0
        Limit = 1
        [Stop] = 2
        Stop_Limit = 3
    End Enum

    Public Enum EnumOrderTerm
        ''' <summary>Good until cancelled.</summary>
        Open = 0
        Day = 1
    End Enum

    Public Enum EnumOrderStatus
        OPEN = 0
        EXECUTED = 1
        CANCELLED = 2
        REJECTED = 3
        PREPARED = 4
    End Enum

    Public Enum EnumRoutingDestination
        AUTO = 0
        SmartRouting = 1
    End Enum

    ''' <summary>
    ''' The place of an order in a bracket: the entering Parent and its TakeProfit and StopLoss
    ''' exits.
    ''' </summary>
    Public Enum EnumOrderPointType
        None = 0
        Parent = 1
        TakeProfit = 2
        StopLoss = 3
    End Enum

    ''' <summary>
    ''' A trigger names the quote price it watches and how it compares: MarketCondition reads
    ''' the names' text.
    ''' </summary>
    Public Enum EnumTriggerType
        Last_Equal = 0
        Last_Greater
        Last_Greater_Or_Equal
        Last_Less
        Last_Less_Or_Equal
        Bid_Equal
        Bid_Greater
        Bid_Greater_Or_Equal
        Bid_Less
        Bid_Less_Or_Equal
        Ask_Equal
        Ask_Greater
        Ask_Greater_Or_Equal
        Ask_Less
        Ask_Less_Or_Equal
        Mid_Equal
        Mid_Greater
        Mid_Greater_Or_Equal
        Mid_Less
        Mid_Less_Or_Equal
    End Enum

    ''' <summary>
    ''' The leg a relative price is measured from.
    ''' </summary>
    Public Enum EnumRelativePriceLegType
        None = 0
        Parent = 1
        Root = 2
    End Enum
#End Region

    <Display(Name:="Symbol", Description:="The market symbol.")>
    Public Property symbol As String
    <Display(Name:="Order Action", Description:="Buy, sell, sell short or buy to cover.")>
    Public Property orderAction As enumOrderAction
    <Display(Name:="Order Status", Description:="The status of the order.")>
    Public Property orderStatus As EnumOrderStatus
    <Display(Name:="Price Type", Description:="How the order is priced.")>
    Public Property priceType As EnumPriceType
    <Display(Name:="Order Type", Description:="Market, limit, stop or stop limit.")>
    Public Property orderType As EnumOrderType
    <Display(Name:="Order Term", Description:="How long the order stays open.")>
    Public Property orderTerm As EnumOrderTerm
    <Display(Name:="Quantity", Description:="The number of shares or contracts ordered.")>
    Public Property orderedQuantity As Decimal
    <Display(Name:="Limit Price")>
    Public Property limitPrice As Decimal
    <Display(Name:="Stop Price")>
    Public Property stopPrice As Decimal

    Private _Quote As New Quote
    ''' <summary>
    ''' The instrument traded; its symbol follows the order's.
    ''' </summary>
    <Bindable(False), Display(AutoGenerateField:=False)>
    Public Property Quote As Quote
        Get
            Return _Quote
        End Get
        Set(value As Quote)
            _Quote = value
        End Set
    End Property

    ''' <summary>
    ''' The quote is saved and loaded with the order.
    ''' </summary>
    Public Overrides Function Save() As XElement
        Dim e = MyBase.Save()
        e.Add(New XElement(NameOf(Quote), Quote.Save))
        Return e
    End Function

    Public Overrides Sub Load(ByVal e As XElement)
        MyBase.Load(e)
        Dim q = GetLoadByKey(e, NameOf(Quote))
        If q IsNot Nothing Then Quote.Load(q)
    End Sub

    Public Function IsSoldShort() As Boolean
        Return IsSoldShort(orderAction)
    End Function

    Public Shared Function IsSoldShort(ByVal e As enumOrderAction) As Boolean
        Return e = enumOrderAction.Sell_Short OrElse e = enumOrderAction.Buy_To_Cover
    End Function

    ''' <summary>
    ''' Buy and Sell_Short open a position, Sell and Buy_To_Cover close one.
    ''' </summary>
    Public Function IsEnteringTrade() As Boolean
        Return orderAction = enumOrderAction.Buy OrElse orderAction = enumOrderAction.Sell_Short
    End Function

End Class
End Namespace
