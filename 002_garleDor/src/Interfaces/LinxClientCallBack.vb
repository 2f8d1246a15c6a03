Imports garleDor.Abstracts
Imports garleDor.Response
Imports System.ServiceModel


Namespace Interfaces
    ''' <summary>
    ''' SessionMode.Required means WCF rejects this contract on any binding that cannot carry
    ''' sessions.
    ''' </summary>
    <ServiceContract(SessionMode:=SessionMode.Required)>
    Public Interface LinxClientCallBack
        ''' <remarks>To be implemented by the client to accept server side callback. One-way: the
        ''' platform sends each event without waiting for the client to handle it.</remarks>
        <OperationContract(IsOneWay:=True)>
        Sub Send_OrderCancelledEvent(e As GenericResponse(Of OrderList))

        <OperationContract(IsOneWay:=True)>
        Sub Send_OrderRejectedEvent(e As GenericResponse(Of OrderList))

        <OperationContract(IsOneWay:=True)>
        Sub Send_OrderPlacedEvent(e As GenericResponse(Of OrderList))
    End Interface
End Namespace
