' Pairs a value with a flag saying whether it is usable, so a missing value can be reported
' without an exception.
Namespace Abstracts

	<Serializable>
	<System.Runtime.InteropServices.ComVisible(True)>
	<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
	Public Class OptimizationSettingResult
		Public Sub New(IsValid As Boolean, Value As Object)
			Me.IsValid = IsValid
			Me.Value = Value
		End Sub

		Public Value As Object
		Public IsValid As Boolean
	End Class
End Namespace
