' Raises an event carrying a PropertyMappingReference for a child property mapping.
Imports garleDor.Addin
Imports garleDor.Arguments
Imports garleDor.Data

Namespace Interfaces
Public Interface IChildPropertyMappingRequest
    Event OnChildPropertyMappingRequest(ByVal e As PropertyMappingReference)
End Interface

End Namespace
