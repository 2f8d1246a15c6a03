' Stand-in for the garleDor trading platform's monitor: keeps the clients that subscribe to order
' events and sends each placed, cancelled and rejected order to all of them.
Imports System.ServiceModel
Imports garleDor.Abstracts
Imports garleDor.Interfaces
Imports garleDor.Response

Public Class MonitorApplication
    Implements IAddInMonitorInterface

    ''' <summary>
    ''' Each subscribed client's callback, by the session it subscribed in.
    ''' </summary>
    Private ReadOnly Subscribers As New Dictionary(Of String, LinxClientCallBack)

    Public Function SubscribeToEvents() As GenericResponse(Of Boolean) Implements IAddInMonitorInterface.SubscribeToEvents
        SyncLock Subscribers
            Subscribers(OperationContext.Current.SessionId) = OperationContext.Current.GetCallbackChannel(Of LinxClientCallBack)()
        End SyncLock
        Return New GenericResponse(Of Boolean)(True)
    End Function

    Public Function UnSubscribeToEvents() As GenericResponse(Of Boolean) Implements IAddInMonitorInterface.UnSubscribeToEvents
        SyncLock Subscribers
            Subscribers.Remove(OperationContext.Current.SessionId)
        End SyncLock
        Return New GenericResponse(Of Boolean)(True)
    End Function

    ''' <summary>
    ''' Sends off the caller's thread, so that a call never waits on a client's callback; a client
    ''' that cannot be reached is dropped.
    ''' </summary>
    Public Sub Publish(send As Action(Of LinxClientCallBack, GenericResponse(Of OrderList)), o As OrderList)
        Dim e As New GenericResponse(Of OrderList)(New OrderList(o.Save))
        Dim targets As List(Of KeyValuePair(Of String, LinxClientCallBack))
        SyncLock Subscribers
            targets = Subscribers.ToList
        End SyncLock
        For Each s In targets
            Threading.Tasks.Task.Run(
                Sub()
                    Try
                        send(s.Value, e)
                    Catch
                        SyncLock Subscribers
                            Subscribers.Remove(s.Key)
                        End SyncLock
                    End Try
                End Sub)
        Next
    End Sub

    ' What no job of the example calls is not part of this stand-in.

    Public Sub LogEvent(ByVal e As LogEvent) Implements IAddInMonitorInterface.LogEvent
        Throw New NotSupportedException()
    End Sub

    Public Function GetLogEvents(ByVal q As RangeOfItemsRequest) As GenericResponse(Of List(Of LogEvent)) Implements IAddInMonitorInterface.GetLogEvents
        Throw New NotSupportedException()
    End Function

    Public Function GetLAllLogEvents() As GenericResponse(Of List(Of LogEvent)) Implements IAddInMonitorInterface.GetLAllLogEvents
        Throw New NotSupportedException()
    End Function

    Public Sub StartBenchmarkSimple(ByVal UniqueKey As String) Implements IAddInMonitorInterface.StartBenchmarkSimple
        Throw New NotSupportedException()
    End Sub

    Public Sub StartBenchmark(ByVal e As Benchmark) Implements IAddInMonitorInterface.StartBenchmark
        Throw New NotSupportedException()
    End Sub

    Public Sub StopAllBenchmarks() Implements IAddInMonitorInterface.StopAllBenchmarks
        Throw New NotSupportedException()
    End Sub

    Public Sub StopBenchmark(ByVal UniqueKey As String) Implements IAddInMonitorInterface.StopBenchmark
        Throw New NotSupportedException()
    End Sub

    Public Sub ClearBenchmarks() Implements IAddInMonitorInterface.ClearBenchmarks
        Throw New NotSupportedException()
    End Sub

    Public Sub ClearLogEvents() Implements IAddInMonitorInterface.ClearLogEvents
        Throw New NotSupportedException()
    End Sub

    Public Function GetBenchmarks() As GenericResponse(Of List(Of Benchmark)) Implements IAddInMonitorInterface.GetBenchmarks
        Throw New NotSupportedException()
    End Function

    Public Function GetSystemStateSummary() As GenericResponse(Of SystemStateReport) Implements IAddInMonitorInterface.GetSystemStateSummary
        Throw New NotSupportedException()
    End Function

End Class
