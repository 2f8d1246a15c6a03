Imports System.ServiceModel
Imports garleDor.Response

Namespace Interfaces
    ''' <summary>
    ''' One instance of OrderServerCallBackHandler is created per client. For each client, I will use the instance (tie with client id/mt5 login) to send callback message.
    ''' </summary>
    <ServiceContract(CallbackContract:=GetType(LinxClientCallBack))>
    Public Interface LinxServerClientRegistrationInterface
        ''' <summary>
        ''' The callback contract needs a duplex binding; clients receive order events on
        ''' LinxClientCallBack after subscribing.
        ''' </summary>
        <OperationContract()>
        Function SubscribeToEvents() As GenericResponse(Of Boolean)
        <OperationContract()>
        Function UnSubscribeToEvents() As GenericResponse(Of Boolean)

    End Interface
End Namespace
