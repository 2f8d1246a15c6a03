' Declares an event whose handlers set the ByRef exist flag for a given PropertyMappingReference.
Imports garleDor.Data

Namespace Interfaces
    Public Interface IRequestPropertyMappingReferenceValidateOfExistence
        Event OnRequestPropertyMappingReferenceValidateOfExistence(e As PropertyMappingReference, ByRef exist As Boolean)
    End Interface
End Namespace
