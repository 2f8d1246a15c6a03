' Adds no members, reusing GenericKeyValueRequest's key and value and its key matching under its
' own type.
Imports System.ComponentModel

Namespace Abstracts

	<Bindable(False)>
	<Serializable>
	<System.Runtime.InteropServices.ComVisible(True)>
	<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
	Public NotInheritable Class EquityTopListRequest
		Inherits GenericKeyValueRequest

	End Class

End Namespace
