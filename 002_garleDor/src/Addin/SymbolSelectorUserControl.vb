' Stores a SymbolSelectorInput for a WPF control and raises OnInputStateReady on every assignment,
' while NotifyFormChange lets callers raise OnFormChange whenever they need to.
Namespace Addin
	<Serializable()>
	Public Class SymbolSelectorUserControl
		Inherits System.Windows.Controls.UserControl

		Public Event OnInputStateReady()
		Public Event OnFormChange()
		Private _InputState As SymbolSelectorInput
		Public Property InputState As SymbolSelectorInput
			Set(value As SymbolSelectorInput)
				_InputState = value
				RaiseEvent OnInputStateReady()
			End Set
			Get
				Return _InputState
			End Get
		End Property

		Public Sub NotifyFormChange()
			RaiseEvent OnFormChange()
		End Sub
	End Class
End Namespace
