' A COM-visible WPF user control that acts as an analysis-window add-in. Each read of AddinInfo
' builds a fresh info object, and Icon returns the shared default icon. The garleDor property
' holds a connection object that is assigned from outside. Disposal only records a flag, which
' IsDisposed reports. StartUpUI is an overridable hook with an empty body.
Imports garleDor.Abstracts
Imports garleDor.Interfaces
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Namespace Addin
<Serializable> <ComVisible(True)> <ClassInterface(ClassInterfaceType.AutoDual)> Public Class AddInAnalysisWindowSolution
    Inherits UserControl
    Implements IgarleDorAddin, IAddInAnalysisWindowSolution
    Public Overridable ReadOnly Property AddinInfo As AddinClassInfo Implements IgarleDorAddin.AddinInfo
        Get
            Return New AddinClassInfo
        End Get
    End Property
    Public Overridable ReadOnly Property Icon As ImageSource Implements IgarleDorAddin.Icon
        Get
            Return AddinBase.GetDefaultIcon
        End Get
    End Property


    Property garleDor As AddInConnectionAnalysis Implements IAddInAnalysisWindowSolution.garleDor


#Region "DisposableSuper"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        ' The flag is set on every call, so IsDisposed reports True after the first Dispose,
        ' whether disposing is True or False.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    Public Function [IsDisposed]() As Boolean Implements IgarleDorAddin.IsDisposed
        Return disposedValue
    End Function
    Public Overridable Sub StartUpUI() Implements IgarleDorAddin.StartUpUI
    End Sub
#End Region
End Class
End Namespace
