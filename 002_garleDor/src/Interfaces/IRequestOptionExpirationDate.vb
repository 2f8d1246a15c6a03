Imports garleDor.Abstracts

Namespace Interfaces
    ''' <summary>
    ''' Takes a symbol and an expiration date; IRequestOptionExpirationsDates below lists the dates
    ''' to pass.
    ''' </summary>
    Public Interface IRequestOptionChainStrikes
        ''' <returns>An List of option chain strikes</returns>
        Function GetOptionChainStrikes(Symbol As String, ExpirationDate As Date) As List(Of OptionChain)
    End Interface

    Public Interface IRequestOptionExpirationsDates
        ''' <returns>List of Option Expiration Dates</returns>
        Function GetOptionExpirationDates(Symbol As String) As List(Of OptionChainExpirationDate)

    End Interface
End Namespace
