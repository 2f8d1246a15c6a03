' Base for strategy utility add-ins; GetData returns Nothing unless a derived class overrides it.
Namespace Addin
<Serializable()> _
Public MustInherit Class StrategyUtilityBase
	Inherits AddinBase
	Implements IStrategyUtilityAddin

	Public Overridable Function GetData(e As StrategyUtilityInput) As StrategyUtilityOutput Implements IStrategyUtilityAddin.GetData
		Return Nothing
	End Function
End Class
End Namespace
