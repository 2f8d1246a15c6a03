' Holds the scanner provider and input objects together with the type names and module name needed
' to recreate them from XML. Save records the current runtime type names before the base element
' is written, then adds Input and ProviderInfo as keyed children. Load runs the base Load first,
' then builds instances from the stored names, and finally fills Input from its child element.
' HasSettings reports whether both instances exist.
Imports garleDor.Abstracts
Imports garleDor.Provider

Namespace Addin
	<System.Serializable()>
	<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
	<System.Runtime.InteropServices.ComVisible(True)>
	 Public NotInheritable Class ScannerSetting
		Inherits BaseAbstract
        
		''' <summary>
		''' Creates the scanner settings based on the file
		''' </summary>
		''' <param name="Path"></param>
		Public Sub New(Path As String)
			LoadFromFile(Path)
		End Sub

		Public Sub New()

		End Sub


		Public Property Input As ScannerProviderInput
		Public Property ProviderInfo As New AddinClassInfo
		Public Property ManifestModuleDLLName As String
		Public Property Provider As ScannerProvider
		Public Property InputTypeName As String
		Public Property ProviderTypeName As String

		Function GetFolder(e As String) As String
			Dim info As IO.FileInfo
			info = New IO.FileInfo(e)
			Return info.Directory.FullName
		End Function

		Public Overrides Function Save() As XElement
			' The type names are captured before MyBase.Save so that the element reflects the
			' current Provider and Input; when either one is Nothing, the previously loaded names
			' stay as they were.
			If Not Provider Is Nothing Then
				ManifestModuleDLLName = Provider.GetType().Assembly.ManifestModule.Name
				ProviderTypeName = Provider.GetType().FullName
			End If

			If Not Input Is Nothing Then
				InputTypeName = Input.GetType.FullName
			End If


			Dim e As XElement

			e = MyBase.Save()

			If Not Input Is Nothing Then
				Input.SaveToByKey(e, NameOf(Input))

			End If
			If Not ProviderInfo Is Nothing Then
				ProviderInfo.SaveToByKey(e, NameOf(ProviderInfo))
			End If

			Return e
		End Function


		Public Overrides Sub Load(e As XElement)
			MyBase.Load(e)
			ProviderInfo.LoadByKey(e, "ProviderInfo")
			If InputTypeName <> Nothing Then
				Input = CreateObjectInstance(InputTypeName)
			End If
			' The provider is first created from its full type name alone, and the manifest module
			' name is used only if that attempt yields Nothing.
			If ProviderTypeName <> Nothing Then Provider = CreateObjectInstance(ProviderTypeName)
			If Provider Is Nothing AndAlso ManifestModuleDLLName <> Nothing AndAlso ProviderTypeName <> Nothing Then
				Provider = CreateObjectInstance(ManifestModuleDLLName, ProviderTypeName)
			End If
			If Input Is Nothing AndAlso ManifestModuleDLLName <> Nothing AndAlso InputTypeName <> Nothing Then
				Input = CreateObjectInstance(ManifestModuleDLLName, InputTypeName)
			End If
			' Input's own values are read only after its instance exists, from the child keyed
			' "Input", which matches the key that Save writes.
			If Not Input Is Nothing Then Input.LoadByKey(e, NameOf(Me.Input))
		End Sub


		Function HasSettings() As Boolean
			Return Not Input Is Nothing AndAlso Not Provider Is Nothing
		End Function
	End Class
End Namespace
