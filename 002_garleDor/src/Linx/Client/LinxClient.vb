Imports System.ServiceModel
Imports garleDor.Abstracts
Imports garleDor.Addin
Imports garleDor.Interfaces
Imports garleDor.Linx.API.Configuration
Imports garleDor.Linx.Utility
Imports garleDor.Response
Imports garleDor.Scripting

Namespace Linx.Client
''' <summary>
''' The Linx API client: a channel to each service of a running garleDor platform, made on first
''' use at the address the platform hosts it (LinxUtility.GetServiceFullAddress), and the
''' platform's order events. Nothing connects until a service is used.
''' </summary>
''' <remarks>
''' The platform's callbacks are taken on their own thread (not the UI's), so an event can arrive
''' while the UI thread waits in a call.
''' </remarks>
<CallbackBehavior(UseSynchronizationContext:=False)>
Public Class LinxClient
    Implements LinxClientCallBack

    Public Sub New()
    End Sub

    Public Property Configuration As New LinxServiceConfigurationBase

    Public Event OnOrderPlacedEvent(e As GenericResponse(Of OrderList))
    Public Event OnOrderCancelledEvent(e As GenericResponse(Of OrderList))
    Public Event OnOrderRejectedEvent(e As GenericResponse(Of OrderList))

    Public ReadOnly Property Monitor As IAddInMonitorInterface
        Get
            Return Channel(Of IAddInMonitorInterface)(GetType(AddInMonitorApplication))
        End Get
    End Property

    Public ReadOnly Property Order As IAddInOrderApplicationInterface
        Get
            Return Channel(Of IAddInOrderApplicationInterface)(GetType(AddInOrderApplication))
        End Get
    End Property

    Public ReadOnly Property Data As IAddInDataApplicationInterface
        Get
            Return Channel(Of IAddInDataApplicationInterface)(GetType(AddInDataApplication))
        End Get
    End Property

    Public ReadOnly Property Account As IAddInAccountApplicationInterface
        Get
            Return Channel(Of IAddInAccountApplicationInterface)(GetType(AddInAccountApplication))
        End Get
    End Property

    Public ReadOnly Property SystemInfo As IAddInSystemInfoInterface
        Get
            Return Channel(Of IAddInSystemInfoInterface)(GetType(AddInSystemInfoApplication))
        End Get
    End Property

    ''' <summary>
    ''' Loads the platform's add-in assemblies into this process; Errors name each file that
    ''' failed to load.
    ''' </summary>
    Public Function LoadAddinsIntoMemory() As GenericResponse(Of List(Of Reflection.Assembly))
        Dim r As New GenericResponse(Of List(Of Reflection.Assembly))(New List(Of Reflection.Assembly))
        Dim paths = SystemInfo.GetAddinDllPaths()
        r.AddError(paths.Errors)
        For Each p In If(paths.Data, New List(Of String))
            Dim a = ScriptingHelper.LoadAssemblyFromFile(p)
            If a.HasErrors OrElse a.Data Is Nothing Then
                r.Errors.Add(p & " : " & String.Join(" ", a.Errors.Select(Function(e) e.Problem)))
            Else
                r.Data.Add(a.Data)
            End If
        Next
        Return r
    End Function

    Private ReadOnly Channels As New Dictionary(Of Type, ICommunicationObject)
    Private ChannelsHost As String

    ''' <summary>
    ''' The channel of a service contract, served by the given platform class; made anew after
    ''' the Host changed or when the last one failed.
    ''' </summary>
    Private Function Channel(Of T)(service As Type) As T
        SyncLock Channels
            If ChannelsHost <> Configuration.Host Then
                Channels.Values.ToList.ForEach(Sub(c) c.Abort())
                Channels.Clear()
                ChannelsHost = Configuration.Host
            End If
            Dim current As ICommunicationObject = Nothing
            If Not Channels.TryGetValue(GetType(T), current) OrElse current.State > CommunicationState.Opened Then
                Dim address As New EndpointAddress(LinxUtility.GetServiceFullAddress(Configuration, service))
                If GetType(T) Is GetType(IAddInMonitorInterface) Then
                    current = CType(New DuplexChannelFactory(Of T)(New InstanceContext(Me), Configuration.CreateBinding(), address).CreateChannel(), ICommunicationObject)
                Else
                    current = CType(New ChannelFactory(Of T)(Configuration.CreateBinding(), address).CreateChannel(), ICommunicationObject)
                End If
                Channels(GetType(T)) = current
            End If
            Return CType(current, T)
        End SyncLock
    End Function

    Private Sub Send_OrderCancelledEvent(e As GenericResponse(Of OrderList)) Implements LinxClientCallBack.Send_OrderCancelledEvent
        RaiseEvent OnOrderCancelledEvent(e)
    End Sub

    Private Sub Send_OrderRejectedEvent(e As GenericResponse(Of OrderList)) Implements LinxClientCallBack.Send_OrderRejectedEvent
        RaiseEvent OnOrderRejectedEvent(e)
    End Sub

    Private Sub Send_OrderPlacedEvent(e As GenericResponse(Of OrderList)) Implements LinxClientCallBack.Send_OrderPlacedEvent
        RaiseEvent OnOrderPlacedEvent(e)
    End Sub

End Class
End Namespace
