Imports System
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports garleDor.Abstracts
Imports garleDor.Attributes
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices

Namespace Abstracts
    ''' <summary>
    ''' AutoDual exposes a class interface whose layout follows member order, so adding or
    ''' reordering public members changes what COM clients bind to.
    ''' </summary>
    <ComVisible(True)>
    <ClassInterface(ClassInterfaceType.AutoDual)>
    <Serializable, Bindable(True)>
    Public Class OrderHistoryReference
        Inherits Order

        Public Sub New()
            MyBase.New()
        End Sub
        Sub New(ByVal e As XElement)
            MyBase.New()
            Me.Load(e)
        End Sub
        ''' <summary>
        ''' Each copy constructor goes through the XML from Save, so only what that Save writes
        ''' reaches this instance.
        ''' </summary>
        Sub New(ByVal o As OrderList)
            MyBase.New()
            Me.Load(o.Save)
        End Sub
        Sub New(ByVal o As Order)
            MyBase.New()
            Me.Load(o.Save)
        End Sub
        Sub New(ByVal o As OrderBase)
            MyBase.New()
            Me.Load(o.Save)
        End Sub
        ''' <summary>
        ''' Throws InvalidCastException when given any other BaseAbstract type.
        ''' </summary>
        Public Overrides Function IsTheSame(ByVal e As BaseAbstract) As Boolean
            Return IsTheSame(CType(e, OrderHistoryReference))
        End Function
        ''' <summary>
        ''' Two references match on order ID and account ID alone; fills, prices and status are not
        ''' compared.
        ''' </summary>
        Public Overloads Function IsTheSame(ByVal e As OrderHistoryReference) As Boolean
            Return CommonShared.StringEquals(e.orderId, Me.orderId) AndAlso CommonShared.StringEquals(e.accountID, Me.accountID)
        End Function
        ''' <summary>
        ''' Values only what was filled, not what was ordered.
        ''' </summary>
        Public Function GetMarketValueBasedOnEnterExit() As Decimal
            Return GetMarketValueBasedOnEnterExit(Me.filledQuantity)


        End Function
        ''' <summary>
        ''' Only executed orders can be intraday; a rejected or open order returns False whatever
        ''' its time.
        ''' </summary>
        Public Function IsIntradayOrder() As Boolean
            If Me.orderStatus = OrderBase.EnumOrderStatus.EXECUTED Then
                ' Same calendar day by the local clock, compared as short-date strings in the
                ' current culture; an unset time never matches today.
                Return Me.orderExecutedTime.ToShortDateString = Now.ToShortDateString
            Else
                Return False
            End If

        End Function
        ''' <summary>
        ''' Entering a trade gives the negated market value and exiting gives it unchanged, so an
        ''' entry and an exit of equal size offset.
        ''' </summary>
        Public Function GetMarketValueBasedOnEnterExit(ByVal thefilledQuantity As Decimal) As Decimal
            Return MarketMath.CalulateMarketValue(executedPrice, thefilledQuantity, IsSoldShort, Quote.Multiplier) * If(IsEnteringTrade(), -1, 1)
        End Function

        ''' <summary>
        ''' Gets or sets the cumulative estimated commission for the group order.
        ''' </summary>
        <Display(Name:="Cumulative Estimated Commission", Description:="The cumulative estimated commission for the group order.")>
        Public Property cumulativeEstimatedCommission As Decimal
        ''' <summary>
        ''' Gets or sets the cumulative estimated fee for the group order.
        ''' </summary>
        <Display(Name:="Cumulative Estimated Fees", Description:="The cumulative estimated fee for the group order.")>
        Public Property cumulativeEstimatedFees As Decimal

        ''' <summary>
        ''' Gets or sets the time the order was executed.
        ''' </summary>
        <Display(Name:="Order Executed Time", Description:="The time the order was executed.")>
        <ShowDatabaseField()>
        Public Property orderExecutedTime As DateTime
        ''' <summary>
        ''' Gets or sets the total cost or proceeds, including commission.
        ''' </summary>
        <Display(Name:="Order Value", Description:="Total cost or proceeds, including commission.")>
        Public Property orderValue As Decimal

        ''' <summary>
        ''' Gets or sets the user's lower trigger price on a buy and upper trigger price on a sell.
        ''' </summary>
        <Display(Name:="Bracket Limit Price", Description:="The user's lower trigger price on a buy and upper trigger price on a sell.")>
        Public Property bracketLimitPrice As Decimal

        ''' <summary>
        ''' Gets or sets the price that the condition of a conditional order is being compared against.
        ''' </summary>
        <Display(Name:="Condition Price", Description:="The price that the condition of a conditional order is being compared against.")>
        Public Property conditionPrice As Decimal
        ''' <summary>
        ''' Gets or sets the symbol that the condition of a conditional order is competing against.
        ''' </summary>
        <Display(Name:="Condition Symbol", Description:="The symbol that the condition of a conditional order is competing against.")>
        Public Property conditionSymbol As String
        ''' <summary>
        ''' Gets or sets the type of comparison the condition of a conditional order is comparing against.
        ''' </summary>
        <Display(Name:="Condition Type", Description:="The type of comparison the condition of a conditional order is comparing against.")>
        Public Property conditionType As OrderList.EnumConditionType
        ''' <summary>
        ''' Gets or sets the order ID of the order that was replaced due to a change order request.
        ''' </summary>
        <Display(Name:="Replaced By Order Id", Description:="The order ID of the order that was replaced due to a change order request.")>
        Public Property replacedByOrderId As Long
        ''' <summary>
        ''' Gets or sets the order ID of the order that this order replaced due to a change order request.
        ''' </summary>
        <Display(Name:="Replaces Order Id", Description:="The order ID of the order that this order replaced due to a change order request.")>
        Public Property replacesOrderId As Long
        ''' <summary>
        ''' Gets or sets the number corresponding to this leg of the order.
        ''' </summary>
        <Bindable(False)>
        <Display(AutoGenerateField:=False)>
        Public Property legNumber As Long

        ''' <summary>
        ''' Gets or sets the number of shares actually filled in the order.
        ''' </summary>
        <Display(Name:="Filled Quantity", Description:="The number of shares actually filled in the order.")>
        <ShowDatabaseField()>
        Public Property filledQuantity As Decimal
        ''' <summary>
        ''' Gets or sets the price the stock was actually purchased for.
        ''' </summary>
        <ShowDatabaseField()>
        <Display(Name:="Executed Price", Description:="The price the stock was actually purchased for.")>
        Public Property executedPrice As Decimal

        ''' <summary>
        ''' Gets or sets the cost billed to the user to perform the requested action.
        ''' </summary>
        <Display(Name:="Estimated Commission", Description:="The cost billed to the user to perform the requested action.")>
        Public Property estimatedCommission As Decimal
        ''' <summary>
        ''' Gets or sets the total amount of fees billed to the user to fill the order.
        ''' </summary>
        <Display(Name:="Estimated Fees", Description:="The total amount of fees billed to the user to fill the order.")>
        Public Property estimatedFees As Decimal







        ''' <summary>
        ''' Option details; expiry is held as separate year, month and day integers that are not
        ''' checked here to form a valid date.
        ''' </summary>
        <Display(Name:="Call Put", Description:="")>
        Public Property callPut As OptionChainBase.EnumchainType
        <Display(Name:="Exp Year", Description:="")>
        Public Property expYear As Integer
        <Display(Name:="Exp Month", Description:="")>
        Public Property expMonth As Integer
        <Display(Name:="Exp Day", Description:="")>
        Public Property expDay As Integer
        <Display(Name:="Strike Price", Description:="")>
        Public Property strikePrice As Decimal

        Public Function IsRejected() As Boolean
            Return Me.orderStatus = OrderBase.EnumOrderStatus.REJECTED
        End Function

        Public Function IsCompletelyFilled() As Boolean


            ' Partial fills, and executions reporting zero quantity or zero price, do not count as
            ' complete.
            Return (Me.orderStatus = OrderBase.EnumOrderStatus.EXECUTED AndAlso Me.filledQuantity = Me.orderedQuantity AndAlso Me.filledQuantity > 0 AndAlso Me.executedPrice > 0)



        End Function

        ''' <summary>
        ''' Unlike GetMarketValueBasedOnEnterExit, this ignores the multiplier, the short flag and
        ''' the direction: 100 filled at 2.50 gives 250 either way.
        ''' </summary>
        Public Function MarketValue() As Decimal
            Return Me.executedPrice * Me._filledQuantity
        End Function
    End Class
End Namespace
