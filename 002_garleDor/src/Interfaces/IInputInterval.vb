' Exposes a read-write bar interval typed as HistQuoteDataBaseRequest.EnumBarInterval.
Imports garleDor.Data

Namespace Interfaces
    Public Interface IInputInterval
        Property Interval As HistQuoteDataBaseRequest.EnumBarInterval

    End Interface
End Namespace
