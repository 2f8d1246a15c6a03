' Contract for building an AccountPosition from the implementing object.
Imports garleDor.Abstracts

Namespace Interfaces
    Public Interface IConvertToAccountPosition
        Function ConvertToAccountPosition() As AccountPosition
    End Interface
End Namespace
