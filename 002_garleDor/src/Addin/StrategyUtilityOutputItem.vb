Imports System.Runtime.InteropServices

Namespace Addin
''' <summary>
''' One item of a strategy utility's output; Type tells a consumer how to read it.
''' </summary>
<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class StrategyUtilityOutputItem
	Inherits Abstracts.BaseAbstract

	Public Enum EnumStrategyUtilityOutputItemType
		NotSet = 0
		Order_Command = 1
		Order_Cancel_Command = 2
		Order_Adjustment = 3
	End Enum

	Public Overridable ReadOnly Property Type As EnumStrategyUtilityOutputItemType
		Get
			Return EnumStrategyUtilityOutputItemType.NotSet
		End Get
	End Property

End Class

''' <summary>
''' The base of the order and cancel commands a strategy utility sends.
''' </summary>
<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public MustInherit Class StrategyUtilityOrderCommandsBase
	Inherits StrategyUtilityOutputItem
End Class

''' <summary>
''' A named value a strategy utility hands back.
''' </summary>
<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public NotInheritable Class StrategyUtilityItemKeyValuePair
	Inherits StrategyUtilityOutputItem

	Public Property Key As String
	Public Property Value As Double
End Class

''' <summary>
''' A pass or fail status a strategy utility hands back.
''' </summary>
<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public NotInheritable Class StrategyUtilityItemStatus
	Inherits StrategyUtilityBooleanValueType

	Public Sub New()
		MyBase.New(False)
	End Sub

	Public Sub New(Value As Boolean)
		MyBase.New(Value)
	End Sub
End Class
End Namespace
