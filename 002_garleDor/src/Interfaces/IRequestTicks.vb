Imports garleDor.Abstracts

Namespace Interfaces
    ''' <summary>
    ''' Address actual instantaneous data as tick for the given symbol and provided period
    ''' </summary>
    Public Interface IRequestTicks
        ''' <summary>
        ''' All selection criteria travel in one TickRequest object.
        ''' </summary>
        Function GetTicks(e As TickRequest) As List(Of Tick)
    End Interface
End Namespace
