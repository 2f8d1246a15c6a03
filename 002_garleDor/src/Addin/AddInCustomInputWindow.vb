' Defines an abstract WPF user control that serves as a serializable, COM-visible base for add-in
' input forms through IDataForm. Derived classes supply the DataFormItem object, and the base
' supplies the DataChanged event and the standard dispose pattern, where the public Dispose routes
' to the overridable Dispose(True).
Imports System.Collections.Concurrent

Imports System.Runtime.CompilerServices
Imports System.Windows.Controls.Primitives
Imports GSObservable.Extensions
Imports GSObservable.Models
Imports garleDor.Abstracts
Imports garleDor.Interfaces
Imports garleDor.Models

Namespace Addin

	<System.Serializable()>
	<System.Runtime.InteropServices.ComVisible(True)>
	<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
	Public MustInherit Class AddInCustomInputWindow
		Inherits System.Windows.Controls.UserControl
		Implements IDataForm, IDisposable
		Public MustOverride Property DataFormItem As Object Implements garleDor.Interfaces.IDataForm.DataFormItem


#Region "IDisposable Support"
		Private disposedValue As Boolean ' To detect redundant calls

		' IDisposable
		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not Me.disposedValue Then
				If disposing Then
				End If
			End If
			Me.disposedValue = True
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
			' Suppressing finalization tells the runtime that no finalizer needs to run once
			' Dispose has been called explicitly.
			GC.SuppressFinalize(Me)
		End Sub

#End Region


	    Public Event DataChanged As IDataForm.DataChangedEventHandler Implements IDataForm.DataChanged
    End Class
End Namespace
