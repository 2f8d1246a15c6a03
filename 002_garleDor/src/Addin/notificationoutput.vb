' Output item carrying one notification. Data is created in the constructor and filled field by
' field from a NotificationInput.
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices

Namespace Addin
<System.Serializable()> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
<ComVisible(True)> _
Public NotInheritable Class NotificationOutput
	Inherits OutputTechnicalBase

	Public Sub New()

		Data = New NotificationOutputItem
	End Sub
	Public Overrides Function HasData() As Boolean
		' True unless Data has been replaced with Nothing, since the constructor always creates
		' it.
		Return Data IsNot Nothing

	End Function

	Public Property Data As NotificationOutputItem
	Public Sub FromInput(e As NotificationInput)
		' Copies into the existing Data object rather than creating a new one.
		Data.Route = e.Route
		Data.Message = e.Message
		Data.UniqueKey = e.GetUniqueKey
		Data.Email_To_Address = e.Email_To_Address

	End Sub

End Class
End Namespace
