' Contract for building an Abstracts.Order from the implementing object.
Imports garleDor.Abstracts


Namespace Interfaces
    Public Interface IConvertToOrder
        Function ConvertToOrder() As Abstracts.Order
    End Interface
End Namespace
