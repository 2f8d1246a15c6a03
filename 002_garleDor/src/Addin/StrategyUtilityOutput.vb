' Collects strategy utility output items in the order they are added. The five typed Add overloads
' all route into one private AddItem.
Imports System.Runtime.InteropServices

Namespace Addin
<System.Serializable()> _
<ComVisible(True)> _
<ClassInterface(ClassInterfaceType.AutoDual)>
Public NotInheritable Class StrategyUtilityOutput
	Inherits OutputTechnicalBase

	Public Sub New()

	End Sub
	Public Overrides Function HasData() As Boolean
		' True once any item has been added.
		Return Data.Count > 0
	End Function

	Public ReadOnly Property Items As List(Of StrategyUtilityOutputItem)
		Get
			' Returns the live list, not a copy, so changes made through it affect this output.
			Return Data
		End Get
	End Property

	Private Sub AddItem(Item As StrategyUtilityOutputItem)
		Data.Add(Item)
	End Sub

	Public Sub Add(e As StrategyUtilityItemKeyValuePair)
		AddItem(e)
	End Sub

	Public Sub Add(e As StrategyUtilityOrderCancelCommands)
		AddItem(e)
	End Sub

	Public Sub Add(e As StrategyUtilityOrderCommands)
		AddItem(e)
	End Sub

	Public Sub Add(e As StrategyUtilityItemStatus)
		AddItem(e)
	End Sub

	Public Sub Add(e As StrategyUtilityOrderAdjustment)
		AddItem(e)
	End Sub

	Public Function GetLastItem() As StrategyUtilityOutputItem
		' Nothing when no items have been added.
		Return Data.LastOrDefault

	End Function

	Private Data As New List(Of StrategyUtilityOutputItem)

End Class
End Namespace
