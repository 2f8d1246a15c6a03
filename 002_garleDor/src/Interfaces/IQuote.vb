' Holds a Quote and raises OnQuoteChanged, passing the quote.
Imports garleDor.Abstracts

Namespace Interfaces
    Public Interface IQuote
        Property Quote As Quote
        Event OnQuoteChanged(q As Quote)
    End Interface
End Namespace
