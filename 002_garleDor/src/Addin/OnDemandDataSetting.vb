' Holds a serializable setting that pairs an on-demand data provider with its input object and
' rebuilds both from XML. Save records the provider's manifest module name and the full type names
' of provider and input. It then writes Input and ProviderInfo as keyed children of the base
' element. Load relies on the base load having restored those names: it first creates instances by
' type name alone, then falls back to the named module. Only after that does it load the input's
' own saved state into the new instance. HasSettings reports whether both objects ended up
' present.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Addin
<System.Serializable()> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
<ComVisible(True)> _
Public NotInheritable Class OnDemandDataSetting
	Inherits Abstracts.BaseAbstract

	Public Sub New(Path As String)
		' Builds the setting straight from a saved file; the parameterless constructor leaves
		' everything unset except the ProviderInfo instance.
		LoadFromFile(Path)
	End Sub

	Public Sub New()
	End Sub

	Public Property Input As Provider.OnDemandDataProviderInput
	Public Property ProviderInfo As New AddinClassInfo
	Public Property ManifestModuleDLLName As String
	Public Property Provider As Provider.OnDemandDataProvider(Of Provider.OnDemandDataProviderInput)
	Public Property InputTypeName As String
	Public Property ProviderTypeName As String

	Public Function GetFolder(e As String) As String
		' Returns the full path of the folder containing the given file path, for example
		' C:\a\b.xml gives C:\a.
		Return New FileInfo(e).Directory.FullName
	End Function

	Public Overrides Function Save() As XElement
		' Names are refreshed only from objects that exist; otherwise any names from an earlier
		' Load are kept as they are.
		If Provider IsNot Nothing Then
			ManifestModuleDLLName = Provider.GetType.Assembly.ManifestModule.Name
			ProviderTypeName = Provider.GetType.FullName
		End If
		If Input IsNot Nothing Then InputTypeName = Input.GetType.FullName
		' The type names are assigned before the base save runs, so they are current when it does.
		Dim R = MyBase.Save
		If Input IsNot Nothing Then Input.SaveToByKey(R, NameOf(Input))
		If ProviderInfo IsNot Nothing Then ProviderInfo.SaveToByKey(R, NameOf(ProviderInfo))
		Return R

	End Function

	Public Overrides Sub Load(e As XElement)
		MyBase.Load(e)
		ProviderInfo.LoadByKey(e, NameOf(ProviderInfo))

		' First attempt by type name only; the module fallback below runs only when this leaves
		' the object Nothing.
		If InputTypeName <> Nothing Then Input = CreateObjectInstance(InputTypeName)
		If ProviderTypeName <> Nothing Then Provider = CreateObjectInstance(ProviderTypeName)

		' The fallback needs both a module name and a type name.
		If Provider Is Nothing AndAlso
			ManifestModuleDLLName <> Nothing AndAlso
			ProviderTypeName <> Nothing Then
			Provider = CreateObjectInstance(ManifestModuleDLLName, ProviderTypeName)
		End If
		If Input Is Nothing AndAlso
			ManifestModuleDLLName <> Nothing AndAlso
			InputTypeName <> Nothing Then
			Input = CreateObjectInstance(ManifestModuleDLLName, InputTypeName)
		End If


		' If no instance could be created, the saved Input element is simply not read.
		If Input IsNot Nothing Then Input.LoadByKey(e, NameOf(Input))
	End Sub

	Public Function HasSettings() As Boolean
		Return Input IsNot Nothing AndAlso Provider IsNot Nothing
	End Function
End Class
End Namespace
