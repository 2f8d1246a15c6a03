' WCF service contract whose one operation returns an AverageTrueRange for a request.
Imports System.ServiceModel
Namespace Interfaces
<ServiceContract()> _
Public Interface IRequestATR
    <OperationContract()> _
    Function GetATR(e As [Abstracts].AverageTrueRangeRequest) As [Abstracts].AverageTrueRange
End Interface
End Namespace
