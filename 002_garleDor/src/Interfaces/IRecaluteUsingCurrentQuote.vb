' Recalculates from a supplied Quote and exposes a read-write Symbol.
Imports garleDor.Abstracts

Namespace Interfaces
    Public Interface IRecaluteUsingCurrentQuote
        Sub RecaluteUsingCurrentQuote(q As Quote)
        Property Symbol As String
    End Interface
End Namespace
