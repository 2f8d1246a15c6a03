''' <summary>
''' Code-behind for a WPF user control that declares no members itself.
''' </summary>
Public Class SymbolSelectorUserControl

End Class
