Imports System.Windows
Imports System.Windows.Media
Namespace Addin
''' <summary>
''' Use this class for your Addins directly integrated in the garleDor Client.
''' The icon of the Addin determines its appearance among all other Addins at the Platform.
''' </summary>
''' <remarks></remarks>
<Serializable(), System.Runtime.InteropServices.ComVisible(True), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class AddInPlatformWindow
    Inherits Controls.UserControl
    Implements Interfaces.IgarleDorAddin, Interfaces.IAddInPlatformWindow

    ''' <summary>
    ''' Provides the connection to the workspace the combined data and layout storage enviornment of garleDor.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property garleDor As AddInConnection Implements Interfaces.IAddInPlatformWindow.garleDor
    Public Overridable ReadOnly Property AddinInfo As AddinClassInfo Implements Interfaces.IgarleDorAddin.AddinInfo
        Get
            ' Returns a fresh empty info object on every call unless overridden.
            Return New AddinClassInfo
        End Get
    End Property

    Public Overridable ReadOnly Property Icon As ImageSource Implements Interfaces.IAddinIcon.Icon
        Get
            ' Uses the shared platform default icon until a subclass supplies its own.
            Return CType(AddinBase.GetDefaultIcon, ImageSource)
        End Get
    End Property
    Public Overridable ReadOnly Property WindowSetup As Abstracts.WindowsSetup Implements Interfaces.IAddInPlatformWindow.WindowSetup
        Get
            Return New Abstracts.WindowsSetup
        End Get
    End Property

    ''' <summary>
    ''' Does nothing by default. Override it together with SaveLayout so the window restores what it
    ''' stored.
    ''' </summary>
    Public Overridable Sub LoadLayout(ByVal e As Xml.Linq.XElement) Implements Interfaces.IAddInPlatformWindow.LoadLayout
    End Sub

    Public Overridable Sub SaveLayout(ByVal e As Xml.Linq.XElement) Implements Interfaces.IAddInPlatformWindow.SaveLayout
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The check guards nothing, and the flag is set on every call. Repeated calls are
        ' harmless, and IsDisposed turns True after the first one.
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    Public Function IsDisposed() As Boolean Implements Interfaces.IgarleDorAddin.IsDisposed
        ' True once Dispose has run, whatever the disposing argument was.
        Return Me.disposedValue
    End Function
#End Region


    ''' <summary>
    ''' Empty by default; override it to build the UI when the platform starts the window.
    ''' </summary>
    Public Overridable Sub StartUpUI() Implements Interfaces.IgarleDorAddin.StartUpUI
    End Sub

End Class


End Namespace
