' Output item that tells the host which orders to cancel. It carries the cancel mode, an optional
' condition, the root order's GUID and a list of order IDs filled through Add. Save and Load
' extend the base XML by storing that list as one comma-joined attribute.
Imports garleDor.Abstracts
Imports System.Runtime.InteropServices

Namespace Addin
<System.Serializable(), _
ComVisible(True), _
ClassInterface(ClassInterfaceType.AutoDual)> _
Public NotInheritable Class StrategyUtilityOrderCancelCommands
	Inherits StrategyUtilityOrderCommandsBase
#Region "New"
	Public Sub New()

	End Sub
	Public Sub New(e As enumSpecializedCancelOrderAction,
				   s As enumSpecializedCancelOrderActionConditions,
				   theRootOrderGUID As String)
		CancelOrderAction = e
		RootOrderGUID = theRootOrderGUID
		SpecialCancelOrderConditions = s

	End Sub
#End Region

	Public Overrides ReadOnly Property Type As StrategyUtilityOutputItem.EnumStrategyUtilityOutputItemType
		Get
			Return EnumStrategyUtilityOutputItemType.Order_Cancel_Command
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

	Public Property SpecialCancelOrderConditions As enumSpecializedCancelOrderActionConditions
	Public Property CancelOrderAction As enumSpecializedCancelOrderAction
	Public Property RootOrderGUID As String

	Public Property ListOfOrderIDsToCancel As New List(Of String)


	Public Overrides Function Save() As XElement
		Dim e = MyBase.Save
		' Written only when the list has IDs, for example "A" and "B" become "A,B". An ID that
		' contains a comma would come back split into two.
		If ListOfOrderIDsToCancel.Count > 0 Then SaveAttributeShared(e, NameOf(ListOfOrderIDsToCancel), String.Join(",", ListOfOrderIDsToCancel.ToArray))
		Return e
	End Function

	Public Overrides Sub Load(e As XElement)
		MyBase.Load(e)
		' With no attribute, or an empty value, the list from construction is kept, so an empty
		' list round-trips as empty.
		If e.Attribute(NameOf(ListOfOrderIDsToCancel)) IsNot Nothing Then
			Dim strList As String = LoadAttributeShared(e, NameOf(ListOfOrderIDsToCancel), Nothing)
			' Replaces the list rather than appending to it.
			If strList <> Nothing Then ListOfOrderIDsToCancel = strList.Split(","c).ToList
		End If
	End Sub

End Class
End Namespace
