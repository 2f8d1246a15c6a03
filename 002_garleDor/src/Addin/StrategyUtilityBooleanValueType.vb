' Abstract output item carrying a single Boolean value, set at construction. Its Type reports
' NotSet unless a derived class overrides it.
Imports System.Runtime.InteropServices

Namespace Addin
<System.Serializable(), _
ClassInterface(ClassInterfaceType.AutoDual), _
ComVisible(True)> _
Public MustInherit Class StrategyUtilityBooleanValueType
	Inherits StrategyUtilityOutputItem
	Public Sub New(Value As Boolean)
		Me.Value = Value
	End Sub
	Public Property Value As Boolean
	Public Overrides ReadOnly Property Type As StrategyUtilityOutputItem.EnumStrategyUtilityOutputItemType
		Get
			Return EnumStrategyUtilityOutputItemType.NotSet
		End Get
	End Property

End Class
End Namespace
