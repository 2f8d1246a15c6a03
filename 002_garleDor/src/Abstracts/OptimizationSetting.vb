Imports System.Collections.ObjectModel
Imports System.Configuration
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports System.Linq
Imports System.Math
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Guid

Imports System.Xml.Linq

Imports System.Windows

Namespace Abstracts

	''' <summary>
	''' One parameter being optimized: CurrentIndex steps through SelectedValues, one value at a
	''' time.
	''' </summary>
	<Serializable>
	<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
	<System.Runtime.InteropServices.ComVisible(True)>
	Public NotInheritable Class OptimizationSetting
		Inherits BaseAbstract

		''' <summary>
		''' A new setting starts enabled, with no values and CurrentIndex at 0.
		''' </summary>
		Public Sub New()

			Me.Enabled = True
			Me.SourceType = EnumSourceType.NoneSet
			Me.SelectedValues = New List(Of Decimal)
		End Sub
		Public Property CurrentIndex As Integer
		Public Property Enabled As Boolean
		Public Property PropertyName As String

		Public Enum EnumSourceType
			NoneSet
			Boolean_Types
			Numbers
			Enumerations
		End Enum
		Public Property SourceType As EnumSourceType

		Public Property SelectedValues As List(Of Decimal)


		''' <summary>
		''' Indicates whether the current index has moved past the last value in the list.
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function IsComplete() As Boolean
			' Example: with 3 values, indexes 0 to 2 are usable and 3 means complete. An empty
			' list counts as complete straight away.
			Return Me.CurrentIndex >= Me.SelectedValues.Count
		End Function

		''' <summary>
		''' Saves all the settings to XML for persistence.
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overrides Function Save() As System.Xml.Linq.XElement
			Dim m = MyBase.Save

			' An empty list writes no SelectedValues element, and Load then leaves the list empty,
			' so emptiness survives a round trip.
			If Me.SelectedValues.Count > 0 Then
				Dim n = SuperSubBaseAbstract.CreateNewByName("SelectedValues")
				Dim newP = SuperSubBaseAbstract.CreateNewByName("p")
				For Each o In Me.SelectedValues
					newP = SuperSubBaseAbstract.CreateNewByName("p")
					newP.Add(New XAttribute("Value", o))
					n.Add(newP)
				Next

				m.Add(n)
			End If

			Return m
		End Function

		''' <summary>
		''' Loads existing setting settings and values from the element being passed in.
		''' </summary>
		''' <param name="e"></param>
		''' <remarks></remarks>
		Public Overrides Sub Load(e As System.Xml.Linq.XElement)
			MyBase.Load(e)

			' The list is cleared first so that loading replaces the values instead of adding to
			' them.
			Me.SelectedValues.Clear()
			Dim v = e.Element("SelectedValues")
			If v IsNot Nothing Then
				For Each n In v.Elements
					' Every child element is read whatever its name, and its Value attribute is
					' converted to Decimal.
					Me.SelectedValues.Add(n.Attribute("Value"))
				Next
			End If
		End Sub

		''' <summary>
		''' Indicates whether any settings have been added to the collection.  
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function HasSettings() As Boolean
			Return Me.SelectedValues.Count > 0
		End Function

		''' <summary>
		''' Indicates whether the item is enabled and has value settings to use.
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function HasSettingsAndEnabled() As Boolean
			Return Me.HasSettings AndAlso Me.Enabled

		End Function

		''' <summary>
		''' Resets the index to the beginning of the list.
		''' </summary>
		''' <remarks></remarks>
		Public Sub ResetIndex()
			Me.CurrentIndex = 0

		End Sub

		''' <summary>
		''' Initialize
		''' </summary>
		''' <remarks></remarks>
		Public Sub Initialize()
			Me.ResetIndex()
		End Sub

		''' <summary>
		''' Gets the current index setting value.
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetCurrentValue() As OptimizationSettingResult
			Try

				' An index past the end returns IsValid False with Value 0 instead of throwing.
				' Callers must check IsValid, because 0 can also be a real setting.
				If Me.SelectedValues.Count > Me.CurrentIndex Then
					Return New OptimizationSettingResult(True, Me.SelectedValues(Me.CurrentIndex))
				Else
					Return New OptimizationSettingResult(False, 0)
				End If


			Catch ex As Exception


			End Try

			Return New OptimizationSettingResult(False, 0)

		End Function

		''' <summary>
		''' Increments the current setting value index.
		''' </summary>
		''' <remarks></remarks>
		Public Sub IncrementFactorial()
			' There is no upper bound check here. IsComplete is what tells when the index has run
			' past the end.
			Me.CurrentIndex += 1
		End Sub


	End Class

End Namespace
