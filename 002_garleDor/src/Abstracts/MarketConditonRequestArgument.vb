' Bundles the inputs for evaluating a set of market conditions: the conditions, a quote, the data
' source route, an associated order, an item GUID and optional value overrides, plus flags that
' steer how results are returned. Callers build it through one of the constructors and set the
' remaining properties directly. GetAssociatedOrderInfo turns the order and robot details into a
' fresh OrderProxy, and HasValueOverrides guards OverrideValues, which applies every override to a
' target object.
Imports garleDor.Addin
Imports garleDor.Arguments
Namespace Abstracts


    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
    <System.Runtime.InteropServices.ComVisible(True)>
    <Serializable>
    Public NotInheritable Class MarketConditonRequestArgument

        Public Sub New(c As IEnumerable(Of Abstracts.MarketCondition), q As Abstracts.Quote, r As AddInDataApplication.EnumDataSourceRoute, o As Abstracts.Order, iItemGUID As String, l As List(Of IOverrideValue))
            Me.Items = c
            Me.Quote = q
            Me.ContextRoute = r
            Me.Order = o
            Me.ItemGUID = iItemGUID
            Me.ValueOverrides = l
        End Sub

        ''' <summary>
        ''' Leaves ValueOverrides as Nothing, so HasValueOverrides returns False for arguments built
        ''' this way.
        ''' </summary>
        Public Sub New(c As IEnumerable(Of Abstracts.MarketCondition), q As Abstracts.Quote, r As AddInDataApplication.EnumDataSourceRoute, o As Abstracts.Order, iItemGUID As String)
            Me.Items = c
            Me.Quote = q
            Me.ContextRoute = r
            Me.Order = o
            Me.ItemGUID = iItemGUID
        End Sub

        ''' <summary>
        ''' Only the order is set; Items, Quote and ItemGUID stay Nothing and ContextRoute keeps its
        ''' default enum value.
        ''' </summary>
        Public Sub New(AssociatedOrder As Abstracts.Order)
            Me.Order = AssociatedOrder
        End Sub

        Public Property ItemGUID As String
        Public Property ValueOverrides As List(Of IOverrideValue)
        Public Property Items As IEnumerable(Of Abstracts.MarketCondition)
        Public Property IsEntering As Boolean
        Public Property ContextRoute As Addin.AddInDataApplication.EnumDataSourceRoute
        Public Property Quote As Abstracts.Quote
        Public Property Order As Abstracts.Order
        Public Property RobotGUID As String
        Public Property IsRobot As Boolean

        Public Property RequiresDataOutputOnly As Boolean
        Public Property AttachDataResult As Boolean

        ''' <summary>
        ''' True when either flag is set, so asking for data output only also implies the result is
        ''' attached.
        ''' </summary>
        Public Function AttachesDataResult() As Boolean
            Return Me.AttachDataResult OrElse Me.RequiresDataOutputOnly
        End Function

        Public Property OutputForPropertyExtensionsUse As Boolean

        Private _ChildData As Object
        Public Property ChildData As Object
            Get
                Return _ChildData
            End Get
            Set(value As Object)
                _ChildData = value
            End Set
        End Property

        ''' <summary>
        ''' Indicates whether the Data is being asked for during the validate code path (Compile time) for Dependency chain construction
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PropertyExtension_Validation_Behavior As Addin.PropertyExtensionInput.EnumPropertyExtensionInputBehavior

        ''' <summary>
        ''' Always returns a new proxy. Order fields are copied only when an order is present, and
        ''' robot details are added independently, so a robot argument with no order yields a proxy
        ''' carrying just IsRobot and RobotGUID.
        ''' </summary>
        Public Function GetAssociatedOrderInfo() As OrderProxy
            Dim newOrderInfo = New OrderProxy
            If Me.Order IsNot Nothing Then
                With newOrderInfo
                    .OrderID = Me.Order.orderId
                    .ParentGUID = Me.Order.ParentGUID
                    .OrderGUID = Me.Order.ItemGUID
                    .RootOrderGUID = Me.Order.RootOrderGUID
                    .EntryExecutedOrderAction = Me.Order.EntryExecutedOrderAction
                    .EntryExecutedPrice = Me.Order.EntryExecutedPrice
                    .EntryExecutedTime = Me.Order.EntryExecutedTime
                    .EntryWasCancelled = Me.Order.EntryWasCancelled
                    ' The sold-short flag is derived from the entry action by
                    ' OrderBase.IsSoldShort rather than copied from the order.
                    .ExecutedOrderWasSoldSHort = OrderBase.IsSoldShort(Me.Order.EntryExecutedOrderAction)
                    .TotalFilledOutstanding = Me.Order.TotalFilledOutstanding
                    .RelativePriceLegType = Me.Order.RelativePriceLegType
                    .ParentIsRoot = Me.Order.ParentIsRoot
                    .AssociatedOrder = Me.Order
                End With
            End If

            If IsRobot Then
                newOrderInfo.IsRobot = True
                newOrderInfo.RobotGUID = Me.RobotGUID
            End If

            Return newOrderInfo
        End Function

        Public Function HasValueOverrides() As Boolean
            Return Me.ValueOverrides IsNot Nothing AndAlso ValueOverrides.Any
        End Function

        ''' <summary>
        ''' ValueOverrides must be set before calling this, so check HasValueOverrides first. Each
        ''' override's OverrideValue receives the same object, in list order.
        ''' </summary>
        Public Sub OverrideValues(i As Object)
            Me.ValueOverrides.ForEach(Sub(o)
                                          o.OverrideValue(i)
                                      End Sub)

        End Sub

    End Class
End Namespace
