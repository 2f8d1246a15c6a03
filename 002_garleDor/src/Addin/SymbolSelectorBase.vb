' Base for symbol selector add-ins. By default GetData returns a new empty output and no user
' control. SupportsSymbolAvoidance and SupportsFinalFilter both start True, and derived classes
' may override either method.
Namespace Addin
<Serializable()> _
Public MustInherit Class SymbolSelectorBase
	Inherits AddinBase
	Implements ISymbolSelectorAddin

#Region "ISymbolSelectorAddin"
	Public Overridable Function GetData(e As SymbolSelectorInput) As SymbolSelectorOutput Implements ISymbolSelectorAddin.GetData
		Return New SymbolSelectorOutput
	End Function

	Public Overridable Function GetSymbolSelectorUserControl() As SymbolSelectorUserControl Implements ISymbolSelectorAddin.GetSymbolSelectorUserControl
		Return Nothing
	End Function

#End Region

#Region "Childmethods"
	Public Property SupportsSymbolAvoidance As Boolean = True
	Public Property SupportsFinalFilter As Boolean = True
#End Region
End Class
End Namespace
