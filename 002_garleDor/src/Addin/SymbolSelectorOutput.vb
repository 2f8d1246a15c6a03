' Declares a sealed, COM-visible symbol selection output whose Data starts as an empty list of
' strings.
Namespace Addin
	<System.Serializable()>
	<System.Runtime.InteropServices.ComVisible(True)>
	<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
	 Public NotInheritable Class SymbolSelectorOutput
		Inherits OutputBase
		Public Property Data As New List(Of String)
	End Class
End Namespace
