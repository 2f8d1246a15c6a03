' Duplex WCF contract for logging, benchmarks and system state: the CallbackContract lets the
' service call the client back through LinxClientCallBack, and SubscribeToEvents and
' UnSubscribeToEvents each return a GenericResponse(Of Boolean). Logging and benchmark commands
' are sent without waiting, and their results are read back through the Get calls.
Imports System.ServiceModel
Imports garleDor.Abstracts
Imports garleDor.Response

Namespace Interfaces
<ServiceContract(CallbackContract:=GetType(LinxClientCallBack))>
<System.Runtime.InteropServices.ComVisible(True)>
Public Interface IAddInMonitorInterface

    ''' <summary>
    ''' One-way: the client call returns once the message is sent, with no reply or fault, and WCF
    ''' requires such operations to have no return value, so these must stay Subs.
    ''' </summary>
    <OperationContract(IsOneWay:=True)>
    Sub LogEvent(ByVal e As LogEvent)

    <OperationContract()>
    Function GetLogEvents(ByVal q As Abstracts.RangeOfItemsRequest) As GenericResponse(Of List(Of LogEvent))

    <OperationContract()>
    Function GetLAllLogEvents() As GenericResponse(Of List(Of LogEvent))

    ''' <summary>
    ''' Benchmarks are started and stopped by a UniqueKey string, or started from a full Benchmark
    ''' object.
    ''' </summary>
    <OperationContract(IsOneWay:=True)>
    Sub StartBenchmarkSimple(ByVal UniqueKey As String)

    <OperationContract(IsOneWay:=True)>
    Sub StartBenchmark(ByVal e As Benchmark)

    <OperationContract(IsOneWay:=True)>
    Sub StopAllBenchmarks()

    <OperationContract(IsOneWay:=True)>
    Sub StopBenchmark(ByVal UniqueKey As String)

    <OperationContract(IsOneWay:=True)>
    Sub ClearBenchmarks()

    <OperationContract(IsOneWay:=True)>
    Sub ClearLogEvents()

    <OperationContract()>
    Function GetBenchmarks() As GenericResponse(Of List(Of Benchmark))

    <OperationContract()>
    Function GetSystemStateSummary() As Response.GenericResponse(Of SystemStateReport)

    <OperationContract()>
    Function SubscribeToEvents() As Response.GenericResponse(Of Boolean)

    <OperationContract()>
    Function UnSubscribeToEvents() As Response.GenericResponse(Of Boolean)

End Interface

End Namespace
