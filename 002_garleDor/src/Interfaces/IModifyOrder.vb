' Receives an Order to apply as a modification.
Imports garleDor.Abstracts


Namespace Interfaces
    Public Interface IModifyOrder
        Sub ModifyOrder(ByVal c As Order)
    End Interface
End Namespace
