Imports System.ComponentModel.DataAnnotations
Namespace Addin
	<System.Serializable()>
	<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
	<System.Runtime.InteropServices.ComVisible(True)>
	 Public Class SymbolSelectorInput
		Inherits InputBase
		''' <summary>
		''' Takes the first found Symbol
		''' </summary>
		Enum EnumFinalSymbolSelectionFilterType
			''' <summary>
			''' Only the first symbol is extraced
			''' </summary>
			First
			''' <summary>
			''' Only the last symbol is extraced
			''' </summary>
			Last
			''' <summary>
			''' Generates multiple output orders based on all the symbols found
			''' </summary>
			Generate_Multiple_Orders
		End Enum

		''' <summary>
		''' Defaults to First, so only one symbol is picked unless changed.
		''' </summary>
		<Attributes.HideFormMember()>
		Public Property Filter As EnumFinalSymbolSelectionFilterType = EnumFinalSymbolSelectionFilterType.First
		<Attributes.HideFormMember()>
		<Display(Description:="Defines the default action to take if no symbols are found")>
		Public Property Default_Action As EnumNoSymobolsFoundAction = EnumNoSymobolsFoundAction.Take_No_Action

		Enum EnumNoSymobolsFoundAction
			Take_No_Action
			Use_Default_Symbol
		End Enum
		''' <summary>
		''' Overridden only to add HideFormMember; the value is kept as a plain auto property.
		''' </summary>
		<Attributes.HideFormMember>
		Public Overrides Property Symbol As String

	End Class

End Namespace
