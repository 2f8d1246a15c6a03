Imports garleDor.Addin.IInput

Namespace Interfaces
    ''' <summary>
    ''' Conveys the capacity to inplement a direct quote request based upon the address system within MarketData
    ''' </summary>
    Public Interface ISupportOnDemandDirectDataQuoteShortID
        Function GetOnDemandDirectDataQuoteShortID() As String

        ''' <summary>
        ''' When True, only the on-demand direct quote is supported.
        ''' </summary>
        Function ExclusivelySupportsOnDemandDirectDataQuote() As Boolean

        ''' <summary>
        ''' The symbol can be read out and written back into the input.
        ''' </summary>
        Function GetQuoteSymbol() As String
        Sub UpdateInputFromQuoteSymbol(ByVal QuoteSymbol As String)
    End Interface
End Namespace
