' Exposes a read-write string property named Symbol.
Imports System.ComponentModel.DataAnnotations


Namespace Interfaces
    Public Interface IQuoteSymbol

        Property Symbol As String

    End Interface
End Namespace
