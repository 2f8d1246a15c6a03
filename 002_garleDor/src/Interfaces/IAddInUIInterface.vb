' WCF contract that opens an indicator selector and returns the chosen inputs and add-in
' references in a DialogResponse; unlike the other contracts here it has no ComVisible attribute.
Imports System.ServiceModel
Imports garleDor.Addin
Imports garleDor.Arguments

Namespace Interfaces
<ServiceContract()>
Public Interface IAddInUIInterface

    <OperationContract()>
    Function ShowIndicatorSelector(ByVal e As IndicatorSelectorRequest) As Response.DialogResponse(Of List(Of InputAndAddinReference))

End Interface

End Namespace
