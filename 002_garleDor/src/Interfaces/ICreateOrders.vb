' Exposes a read-write Order property that callers can read or replace.
Imports garleDor.Abstracts

Namespace Interfaces
    Public Interface ICreateOrders
        Property Order As Order
    End Interface
End Namespace
