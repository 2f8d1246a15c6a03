Namespace Interfaces
    ''' <summary>
    ''' Marks an object sent to the platform as a request.
    ''' </summary>
    Public Interface IRequest
    End Interface
End Namespace
