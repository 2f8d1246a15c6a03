Imports System.Windows
Namespace Addin

'Physical UI representation of AnalysisAddin
'Not a fully EntriyPoint UI Interface, because Views are connected AnalysisTabs
<Serializable(), System.Runtime.InteropServices.ComVisible(True), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class AddInAnalysisWindow
    Inherits Controls.UserControl
    Implements Interfaces.IgarleDorAddin, Interfaces.IAddInAnalysisWindow

    ''' <summary>
    ''' Provides the connection to the workspace the combined data and layout storage enviornment of garleDor.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property garleDor As AddInConnectionAnalysis Implements Interfaces.IAddInAnalysisWindow.garleDor
    Public Overridable ReadOnly Property AddinInfo As AddinClassInfo Implements Interfaces.IgarleDorAddin.AddinInfo
        Get
            ' Returns a fresh empty info object on every call unless overridden.
            Return New AddinClassInfo
        End Get
    End Property

    Public Overridable ReadOnly Property Icon As Windows.Media.ImageSource Implements Interfaces.IAddinIcon.Icon
        Get
            ' Uses the shared platform default icon until a subclass supplies its own.
            Return CType(AddinBase.GetDefaultIcon, Windows.Media.ImageSource)
        End Get
    End Property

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
    ''' Empty by default; override it to build the view when the platform starts it.
    ''' </summary>
    Public Overridable Sub StartUpUI() Implements Interfaces.IgarleDorAddin.StartUpUI
    End Sub
End Class

End Namespace
