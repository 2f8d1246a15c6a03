Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices

Namespace Abstracts
''' <summary>
''' An order as it is placed, with the child orders of its bracket.
''' </summary>
<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
<Bindable(True)>
Public Class Order
    Inherits OrderBase
    Implements Interfaces.IContainOrders
    Implements Interfaces.IEntryOrderInfo

    ''' <summary>
    ''' An order together with the child orders of its bracket, kept in Orders, saved as a nested
    ''' Orders element and rebuilt on load. The sync methods and ResetAllIDs walk the whole tree
    ''' depth first, so a change made on the root reaches every descendant. Loading replaces the
    ''' children, so an order loaded twice keeps only the second element's children.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Field initializers run before this body, so the Orders collection and the inherited Quote
    ''' already exist when Load fills them.
    ''' </summary>
    Public Sub New(ByVal e As XElement)
        Me.Load(e)
    End Sub

    <Display(Name:="Message")>
    Public Property Message As String
    <Display(Name:="Order Point", Description:="Parent, take profit or stop loss.")>
    Public Property OrderPointType As EnumOrderPointType
    <Display(Name:="Price Offset", Description:="The offset from the price the order's leg is measured from.")>
    Public Property VariablePriceOffset As Decimal
    <Bindable(False), Display(AutoGenerateField:=False)>
    Public Property RelativePriceLegType As EnumRelativePriceLegType
    <Bindable(False), Display(AutoGenerateField:=False)>
    Public Property ParentIsRoot As Boolean

#Region "Entry"
    <Bindable(False), Display(AutoGenerateField:=False)>
    Public Property EntryExecutedOrderAction As enumOrderAction
    <Bindable(False), Display(AutoGenerateField:=False)>
    Public Property EntryExecutedPrice As Decimal
    <Bindable(False), Display(AutoGenerateField:=False)>
    Public Property EntryExecutedTime As Date
    <Bindable(False), Display(AutoGenerateField:=False)>
    Public Property EntryWasCancelled As Boolean
    <Bindable(False), Display(AutoGenerateField:=False)>
    Public Property TotalFilledOutstanding As Decimal Implements Interfaces.IEntryOrderInfo.TotalFilledOutstanding
#End Region

    ''' <summary>
    ''' The collection is never replaced, so handlers bound to its change events keep working after
    ''' Load, which clears and refills it in place.
    ''' </summary>
    Private ReadOnly _Orders As New ObservableCollection(Of Order)
    ''' <summary>
    ''' The bracket's child orders, saved and loaded with this order.
    ''' </summary>
    <Bindable(False), Display(AutoGenerateField:=False)>
    Public ReadOnly Property Orders As ObservableCollection(Of Order) Implements Interfaces.IContainOrders.Orders
        Get
            Return _Orders
        End Get
    End Property

    ''' <summary>
    ''' Gives the order's symbol to its quote and to its child orders.
    ''' </summary>
    Public Sub SyncOrderSymbol()
        ' The quote takes the symbol first and then parses it: an option symbol such as
        ' SPY160715C00213000 fills the quote's option fields, and any other symbol leaves them as
        ' they were.
        Quote.symbol = symbol
        Quote.ConvertFromOptionSymbology()
        For Each o In Orders
            o.symbol = symbol
            ' Recursion carries the symbol down every level, overwriting whatever symbol a child
            ' had.
            o.SyncOrderSymbol()
        Next
    End Sub

    ''' <summary>
    ''' Gives the order's quantity to its child orders.
    ''' </summary>
    Public Sub SyncOrderedQuantity()
        For Each o In Orders
            ' Each child, and its children in turn, gets this order's quantity, so a bracket of 10
            ' shares gives its take profit and stop loss 10 each.
            o.orderedQuantity = orderedQuantity
            o.SyncOrderedQuantity()
        Next
    End Sub

    Public Overrides Sub ResetAllIDs()
        MyBase.ResetAllIDs()
        For Each o In Orders
            o.ResetAllIDs()
        Next
    End Sub

    ''' <summary>
    ''' The action that opens a position on that side.
    ''' </summary>
    Public Shared Function GetEnteringOrderAction(ByVal q As Quote, ByVal e As AccountPosition.EnumLongShort) As enumOrderAction
        ' Only the side decides the action: SHORT gives Sell_Short and every other side gives Buy.
        Return If(e = AccountPosition.EnumLongShort.SHORT, enumOrderAction.Sell_Short, enumOrderAction.Buy)
    End Function

    Public Overrides Function Save() As XElement
        Dim e = MyBase.Save()
        ' The Orders element is written only when there are children, so a leaf order's XML has
        ' none, and Load reads its absence as an empty list.
        If Orders.Any Then e.Add(New XElement(NameOf(Orders), Orders.Select(Function(o) o.Save)))
        Return e
    End Function

    Public Overrides Sub Load(ByVal e As XElement)
        MyBase.Load(e)
        ' On Nothing the existing children are kept; Clear below runs only when there is an
        ' element to read.
        If e Is Nothing Then Return
        Orders.Clear()
        Dim c = e.Element(NameOf(Orders))
        If c IsNot Nothing Then
            For Each o In c.Elements
                ' Each child is built through the XElement constructor, which loads that child's
                ' own children, so the whole tree is rebuilt.
                Orders.Add(New Order(o))
            Next
        End If
    End Sub

End Class
End Namespace
