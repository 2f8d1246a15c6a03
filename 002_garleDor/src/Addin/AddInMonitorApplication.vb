Imports System.Runtime.InteropServices
Imports garleDor.Abstracts
Imports garleDor.Interfaces
Imports garleDor.Response

Namespace Addin

''' <summary>
''' Facade of the host's monitor (log events, benchmarks, order-event subscriptions): every call is forwarded to Master.Applications.Monitor.
''' </summary>
<Serializable> _
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class AddInMonitorApplication
    Inherits AddInBaseApplication
    Implements IAddInMonitorInterface

    ''' <summary>
    ''' A public parameterless constructor lets COM clients create this ComVisible class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal m As Object)
        MyBase.New(m)
    End Sub

    ''' <summary>
    ''' The monitor object is looked up and cast again on each call. The cast throws
    ''' InvalidCastException if the object does not implement IAddInMonitorInterface.
    ''' </summary>
    Private Function MonitorInterface() As IAddInMonitorInterface
        Return CType(Master.Applications.Monitor, IAddInMonitorInterface)
    End Function

    Public Sub LogEvent(ByVal e As LogEvent) Implements IAddInMonitorInterface.LogEvent
        MonitorInterface.LogEvent(e)
    End Sub

    ''' <summary>
    ''' The range request is forwarded untouched, so any bounds checking is done by the host
    ''' monitor, and its GenericResponse list comes back as it is.
    ''' </summary>
    Public Function GetLogEvents(ByVal q As Abstracts.RangeOfItemsRequest) As GenericResponse(Of List(Of LogEvent)) Implements IAddInMonitorInterface.GetLogEvents
        Return MonitorInterface.GetLogEvents(q)
    End Function

    Public Function GetLAllLogEvents() As GenericResponse(Of List(Of LogEvent)) Implements IAddInMonitorInterface.GetLAllLogEvents
        Return MonitorInterface.GetLAllLogEvents()
    End Function

    ''' <summary>
    ''' This takes only a string key, whereas StartBenchmark takes a whole Benchmark object.
    ''' StopBenchmark takes a string key of the same form.
    ''' </summary>
    Public Sub StartBenchmarkSimple(ByVal UniqueKey As String) Implements IAddInMonitorInterface.StartBenchmarkSimple
        MonitorInterface.StartBenchmarkSimple(UniqueKey)
    End Sub

    Public Sub StartBenchmark(ByVal e As Benchmark) Implements IAddInMonitorInterface.StartBenchmark
        MonitorInterface.StartBenchmark(e)
    End Sub

    ''' <summary>
    ''' StopAllBenchmarks and ClearBenchmarks are separate host calls, and this facade never calls
    ''' one from the other.
    ''' </summary>
    Public Sub StopAllBenchmarks() Implements IAddInMonitorInterface.StopAllBenchmarks
        MonitorInterface.StopAllBenchmarks()
    End Sub

    Public Sub StopBenchmark(ByVal UniqueKey As String) Implements IAddInMonitorInterface.StopBenchmark
        MonitorInterface.StopBenchmark(UniqueKey)
    End Sub

    Public Sub ClearBenchmarks() Implements IAddInMonitorInterface.ClearBenchmarks
        MonitorInterface.ClearBenchmarks()
    End Sub

    Public Sub ClearLogEvents() Implements IAddInMonitorInterface.ClearLogEvents
        MonitorInterface.ClearLogEvents()
    End Sub

    Public Function GetBenchmarks() As GenericResponse(Of List(Of Benchmark)) Implements IAddInMonitorInterface.GetBenchmarks
        Return MonitorInterface.GetBenchmarks()
    End Function

    Public Function GetSystemStateSummary() As Response.GenericResponse(Of SystemStateReport) Implements IAddInMonitorInterface.GetSystemStateSummary
        Return MonitorInterface.GetSystemStateSummary()
    End Function

    ''' <summary>
    ''' Subscribe and unsubscribe are forwarded independently. The facade keeps no subscription
    ''' state, so repeated or unmatched calls are handled by the host alone and reported through the
    ''' Boolean response.
    ''' </summary>
    Public Function SubscribeToEvents() As Response.GenericResponse(Of Boolean) Implements IAddInMonitorInterface.SubscribeToEvents
        Return MonitorInterface.SubscribeToEvents()
    End Function

    Public Function UnSubscribeToEvents() As Response.GenericResponse(Of Boolean) Implements IAddInMonitorInterface.UnSubscribeToEvents
        Return MonitorInterface.UnSubscribeToEvents()
    End Function

End Class
End Namespace
