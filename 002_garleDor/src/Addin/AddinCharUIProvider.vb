Imports System.Xml.Linq

Imports System.Windows.Controls
Imports garleDor.Interfaces
Imports System.Windows.Media

Namespace Addin
    ''' <summary>
    ''' Addin Charting UIProvider
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
    Public Class AddInCharUIProvider
        Inherits UserControl
        Implements IgarleDorAddin
        Implements IAddInCharUIProvider

#Region "Addin"
        Public Overridable ReadOnly Property AddinInfo As Addin.AddinClassInfo Implements IgarleDorAddin.AddinInfo
            Get
                ' A new instance is built on every read, so changes made to a returned
                ' AddinClassInfo are not kept.
                Return New Addin.AddinClassInfo
            End Get
        End Property
        Public Overridable ReadOnly Property Icon As ImageSource Implements IgarleDorAddin.Icon
            Get
                ' CType throws InvalidCastException if the default icon is not an ImageSource.
                Return CType(AddinBase.GetDefaultIcon(), ImageSource)
            End Get
        End Property
        ''' <summary>
        ''' Gets or sets the ion DESK set of commands for addins.
        ''' </summary>
        ''' <value>
        ''' The ion desk.
        ''' </value>
        ''' <remarks>Taken from garleDor</remarks>
        Public Property garleDor As AddInConnection Implements IAddInCharUIProvider.garleDor
#End Region
#Region "Window Setup"
        ''' <summary>
        ''' Gets the new Window Setup instance.
        ''' </summary>
        ''' <value>
        ''' The setup for windows.
        ''' </value>
        ''' <remarks>Abstracted from ionWindow</remarks>
        Public Overridable ReadOnly Property WindowSetup As Abstracts.WindowsSetup Implements IAddInCharUIProvider.WindowSetup
            Get
                ' Like AddinInfo, each read returns a fresh setup, so callers should keep their
                ' own reference if they change it.
                Return New Abstracts.WindowsSetup
            End Get
        End Property
#End Region
#Region "UI"
        ''' <summary>
        ''' Loads the layout.
        ''' </summary>
        ''' <param name="e">The <see cref="XElement"/> instance containing the event data.</param>
        ''' <remarks></remarks>
        Public Overridable Sub LoadLayout(e As XElement) Implements IAddInCharUIProvider.LoadLayout

        End Sub
        ''' <summary>
        ''' Saves the layout.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub SaveLayout(e As XElement) Implements IAddInCharUIProvider.SaveLayout

        End Sub


#End Region
#Region "IDisposable Support"
        'To detect redundant calls to dispose
        Private disposedValue As Boolean
        ''' <summary>
        ''' Dispose pattern implementation (used to release objects from memory)
        ''' </summary>
        ''' <param name="disposing"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
            End If
            ' The flag is set on every call, so IsDisposed reports True after the first Dispose.
            ' Subclasses release their own resources in an override and call the base to keep this
            ' flag accurate.
            Me.disposedValue = True
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' This stops a finalizer declared by a subclass from running after explicit disposal.
            GC.SuppressFinalize(Me)
        End Sub
        Public Function IsDisposed() As Boolean Implements IgarleDorAddin.IsDisposed
            ' This reports only whether Dispose has run. It does not check whether any resources
            ' were actually released.
            Return disposedValue
        End Function

#End Region
        ''' <summary>
        ''' Starts up the UI.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub StartUpUI() Implements IgarleDorAddin.StartUpUI

        End Sub
    End Class

End Namespace
