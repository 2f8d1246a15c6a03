' WCF and COM contract for outgoing messages: a simple trading report, a data report, or a
' ready-built System.Net.Mail MailMessage, each answered with a BasicResponse.
Imports System.Net.Mail
Imports System.ServiceModel
Imports garleDor.Arguments
Imports garleDor.Response

Namespace Interfaces
<ServiceContract()>
<System.Runtime.InteropServices.ComVisible(True)>
Public Interface IAddInMessagingInterface
    <OperationContract()>
    Function SendSimpleTradingReport(ByVal e As TradingReportRequest) As BasicResponse

    <OperationContract()>
    Function SendReport(ByVal e As DataReportArgument) As BasicResponse

    <OperationContract()>
    Function SendEmail(ByVal e As MailMessage) As BasicResponse

End Interface

End Namespace
