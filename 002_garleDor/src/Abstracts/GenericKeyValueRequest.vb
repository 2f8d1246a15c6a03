' Carries a key and value for a subscription request, and matches another object when that
' object's DataOwnerKey equals Key ignoring case, so "abc" matches "ABC".
Imports System.ComponentModel

Namespace Abstracts

	<Bindable(False)>
	<Serializable>
	<System.Runtime.InteropServices.ComVisible(True)>
	<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
	Public Class GenericKeyValueRequest
		Inherits SubscriptionObject

		Public Property Key As String
		Public Property Value As String

		Public Overrides Function IsTheSame(e As BaseAbstract) As Boolean
			Return e.DataOwnerKey.ToUpper = Me.Key.ToUpper
		End Function

	End Class
End Namespace
