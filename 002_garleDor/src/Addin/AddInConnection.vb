' Gives an add-in one host object, held as an untyped Object, and builds service facades from it:
' Data, AIRS, SystemInfo, Script, Messaging, UI, Order and Monitor. Each facade is created on
' first read with the host object current at that moment, then cached. ConnectFrom replaces the
' host but does not reset facades already created, so the host must be set before the first facade
' is read. AddInConnection adds a clamped progress event and a cancel flag read from the Script
' facade. AddInConnectionMCS also carries a market-condition request as OrderContext.
Imports System.ServiceModel
Imports WebInterface

Namespace Addin
<Serializable> _
Public MustInherit Class AddInConnectionBase
    Implements IDisposable, Interfaces.IScriptingAddInConnection, Interfaces.IDataSourceContext

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Stores the host object that every facade created later is constructed with.
    ''' </summary>
    Public Sub New(ByVal m As Object)
        _Master = m
    End Sub
    Protected Friend ReadOnly Property Master As Object
        Get
            Return _Master
        End Get
    End Property
    Private _Master As Object


    Public Enum EnumRuntimeMode
        Normal
        DEBUG
    End Enum

    ''' <summary>
    ''' Only swaps the host reference; cached facades keep the host they were built with.
    ''' </summary>
    Friend Sub ConnectFrom(ByVal m As Object)
        _Master = m
    End Sub

    ''' <summary>
    ''' Explicit interface implementation, so callers holding IScriptingAddInConnection reach the
    ''' same ConnectFrom as Friend callers.
    ''' </summary>
    Private Sub ScriptingConnectFrom(ByVal m As Object) Implements Interfaces.IScriptingAddInConnection.ConnectFrom
        ConnectFrom(m)
    End Sub

    Private _Data As AddInDataApplication
    ''' <summary>
    ''' Lazy pattern shared by every facade property below: the first read builds the facade from
    ''' the current host, and later reads return that same instance.
    ''' </summary>
    Public ReadOnly Property Data As AddInDataApplication
        Get
            If _Data Is Nothing Then
                _Data = New AddInDataApplication(_Master)
            End If
            Return _Data
        End Get
    End Property

    Private _AIRS As garleDor.AIRS.Applications.AddInAIRSRootApplication
    Public ReadOnly Property AIRS As garleDor.AIRS.Applications.AddInAIRSRootApplication
        Get
            If _AIRS Is Nothing Then
                _AIRS = New garleDor.AIRS.Applications.AddInAIRSRootApplication(_Master)
            End If
            Return _AIRS
        End Get
    End Property

    Private _SystemInfoApplication As AddInSystemInfoApplication
    Public ReadOnly Property SystemInfo As AddInSystemInfoApplication
        Get
            If _SystemInfoApplication Is Nothing Then
                _SystemInfoApplication = New AddInSystemInfoApplication(_Master)
            End If
            Return _SystemInfoApplication
        End Get
    End Property

    Private _Script As AddInScriptApplication
    ''' <summary>
    ''' This cached instance is the one AddInConnection.CancelScript reads, so StartScript and
    ''' StopScript called on it drive that flag.
    ''' </summary>
    Public ReadOnly Property Script As AddInScriptApplication
        Get
            If _Script Is Nothing Then
                _Script = New AddInScriptApplication(Master)
            End If
            Return _Script

        End Get
    End Property

    Private _MessagingApplication As AddInMessagingApplication
    Public ReadOnly Property Messaging As AddInMessagingApplication
        Get
            If _MessagingApplication Is Nothing Then
                _MessagingApplication = New AddInMessagingApplication(_Master)
            End If
            Return _MessagingApplication
        End Get
    End Property

    Private _UI As AddInUIApplication
    Public ReadOnly Property UI As AddInUIApplication
        Get
            If _UI Is Nothing Then
                _UI = New AddInUIApplication(Master)
            End If
            Return _UI
        End Get
    End Property

    Private _Order As AddInOrderApplication
    Public ReadOnly Property Order As AddInOrderApplication
        Get
            If _Order Is Nothing Then
                _Order = New AddInOrderApplication(Master)
            End If
            Return _Order
        End Get
    End Property

    Private _Monitor As AddInMonitorApplication
    Public ReadOnly Property Monitor As AddInMonitorApplication
        Get
            If _Monitor Is Nothing Then
                _Monitor = New AddInMonitorApplication(Master)
            End If
            Return _Monitor
        End Get
    End Property


    ''' <summary>
    ''' Casts the host to IDataSourceContext and wraps its context in a new Data.DataSourceContext
    ''' on every read; a host that does not implement the interface makes CType throw
    ''' InvalidCastException.
    ''' </summary>
    Public ReadOnly Property DataSourceContext As Data.DataSourceContext Implements Interfaces.IDataSourceContext.DataSourceContext
        Get
            Return New Data.DataSourceContext(CType(_Master, Interfaces.IDataSourceContext).DataSourceContext)
        End Get
    End Property

    ''' <summary>
    ''' Reads Route directly from the host's context without wrapping it.
    ''' </summary>
    Public ReadOnly Property DataSourceRoute As AddInDataApplication.EnumDataSourceRoute Implements Interfaces.IDataSourceContext.DataSourceRoute
        Get
            Return CType(_Master, Interfaces.IDataSourceContext).DataSourceContext.Route
        End Get
    End Property


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Runs the overridable Dispose(True), which here only sets disposedValue, then suppresses
    ''' finalization.
    ''' </summary>
    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class


<Serializable()> _
Public Class AddInConnectionMCS
    Inherits AddInConnectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal m As Object)
        MyBase.New(m)
    End Sub
    ''' <summary>
    ''' Sets the host first and then the order context, so both are in place once construction ends.
    ''' </summary>
    Public Sub New(ByVal m As Object, ByVal r As Abstracts.MarketConditonRequestArgument)
        MyBase.New(m)
        OrderContext = r
    End Sub

    ''' <summary>
    ''' Replaces the host and the order context together.
    ''' </summary>
    Public Overloads Sub ConnectFrom(ByVal m As Object, r As Abstracts.MarketConditonRequestArgument)
        ConnectFrom(m)
        OrderContext = r
    End Sub

    Public Property OrderContext As Abstracts.MarketConditonRequestArgument
End Class

''' <summary>
''' Sealed variant that only forwards the host to AddInConnection.
''' </summary>
<Serializable()>
Public NotInheritable Class AddInConnectionAnalysis
    Inherits AddInConnection
    Public Sub New(ByVal m As Object)
        MyBase.new(m)
    End Sub
End Class
    <Serializable()> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class AddInConnection : Inherits AddInConnectionBase
        Public Sub New()
        End Sub

        Public Sub New(m As Object)
            MyBase.New(m)
        End Sub

        Public Event OnProgress(ByVal e As Integer)

        ''' <summary>
        ''' Clamps the value into 0 to 100 before raising OnProgress: -5 becomes 0, 150 becomes 100,
        ''' and 42 passes through unchanged.
        ''' </summary>
        Public Sub ReportProgress(ByVal e As Integer)
            If e < 0 Then e = 0
            If e > 100 Then e = 100
            RaiseEvent OnProgress(e)
        End Sub

        ''' <summary>
        ''' Reading this creates the Script facade if it does not exist yet; it is True after
        ''' StopScript and False after StartScript.
        ''' </summary>
        Public ReadOnly Property CancelScript As Boolean
            Get
                Return Script.CancelScript
            End Get
        End Property
    End Class
End Namespace
