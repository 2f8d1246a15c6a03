' Exposes a read-write bar time span typed as HistQuoteDataBaseRequest.EnumBarTimeSpan.
Imports garleDor.Data

Namespace Interfaces
    Public Interface IInputTimeSpan
        Property Time_Span As HistQuoteDataBaseRequest.EnumBarTimeSpan

    End Interface
End Namespace
