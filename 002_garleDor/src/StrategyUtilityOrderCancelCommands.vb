''' <summary>
''' Order-cancellation output item whose Type is always Order_Cancel_Command. It names a cancel
''' action, a condition and the root order GUID, and it collects the order IDs to cancel through
''' Add. With the parameterless constructor, the action and condition default to
''' Cancel_Order_Entirely_Including_Root and None. Save and Load first defer to the base class, then
''' round-trip the ID list as one comma-joined attribute: IDs "A" and "B" become "A,B". An empty
''' list writes no attribute. When Load finds the key missing or empty, the instance keeps whatever
''' list it already holds.
''' </summary>
<Serializable()> _
Public NotInheritable Class StrategyUtilityOrderCancelCommands : Inherits Addin.StrategyUtilityOrderCommandsBase

    Private _SpecialCancelOrderConditions As enumSpecializedCancelOrderActionConditions
    Private _CancelOrderAction As enumSpecializedCancelOrderAction
    Private _RootOrderGUID As String
    Private _ListOfOrderIDsToCancel As New List(Of String)

    Public Overrides ReadOnly Property Type As garleDor.Addin.StrategyUtilityOutputItem.EnumStrategyUtilityOutputItemType
        Get
            Return Addin.StrategyUtilityOutputItem.EnumStrategyUtilityOutputItemType.Order_Cancel_Command
        End Get
    End Property

    Public Sub Add(OrderID As String)
        ListOfOrderIDsToCancel.Add(OrderID)
    End Sub

    Public Enum enumSpecializedCancelOrderActionConditions
        None
        Only_When_No_Orders_Have_Been_Filled
    End Enum

    Public Enum enumSpecializedCancelOrderAction
        Cancel_Order_Entirely_Including_Root
        Cancel_Only_Targeted_Order_Legs
    End Enum

    Public Sub New()
    End Sub

    Public Sub New(e As enumSpecializedCancelOrderAction, s As enumSpecializedCancelOrderActionConditions, theRootOrderGUID As String)
        CancelOrderAction = e
        RootOrderGUID = theRootOrderGUID
        SpecialCancelOrderConditions = s
    End Sub

    Public Property SpecialCancelOrderConditions As enumSpecializedCancelOrderActionConditions
        Get
            Return _SpecialCancelOrderConditions
        End Get
        Set(ByVal value As enumSpecializedCancelOrderActionConditions)
            _SpecialCancelOrderConditions = value
        End Set
    End Property

    Public Property CancelOrderAction As enumSpecializedCancelOrderAction
        Get
            Return _CancelOrderAction
        End Get
        Set(ByVal value As enumSpecializedCancelOrderAction)
            _CancelOrderAction = value
        End Set
    End Property

    Public Property RootOrderGUID As String
        Get
            Return _RootOrderGUID
        End Get
        Set(ByVal value As String)
            _RootOrderGUID = value
        End Set
    End Property

    Public Property ListOfOrderIDsToCancel As List(Of String)
        Get
            Return _ListOfOrderIDsToCancel
        End Get
        Set(ByVal value As List(Of String))
            _ListOfOrderIDsToCancel = value
        End Set
    End Property

    Public Overrides Function Save() As XElement
        Dim e As XElement = MyBase.Save
        If ListOfOrderIDsToCancel.Count > 0 Then
            Abstracts.SuperSubBaseAbstract.SaveAttributeShared(e, "ListOfOrderIDsToCancel", String.Join(",", ListOfOrderIDsToCancel.ToArray))
        End If
        Return e
    End Function

    Public Overrides Sub Load(e As XElement)
        MyBase.Load(e)
        If Abstracts.CommonShared.KeyExist(e, "ListOfOrderIDsToCancel") Then
            Dim str As String = Abstracts.SuperSubBaseAbstract.LoadAttributeShared(e, "ListOfOrderIDsToCancel", Nothing)
            If str <> Nothing Then
                ListOfOrderIDsToCancel = str.Split(","c).ToList
            End If
        End If
    End Sub

End Class
