' Contract for building a Quote from the implementing object.
Imports garleDor.Abstracts

Namespace Interfaces
    Public Interface IConvertToQuote
        Function ConvertToQuote() As Quote
    End Interface
End Namespace
