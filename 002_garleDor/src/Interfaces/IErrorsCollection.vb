' Exposes a read-write Errors object held by the implementer.
Imports garleDor.Abstracts

Namespace Interfaces
    Public Interface IErrorsCollection

        Property Errors As Errors

    End Interface
End Namespace
