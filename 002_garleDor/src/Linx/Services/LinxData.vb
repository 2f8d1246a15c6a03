Namespace Linx.Services
    ''' <summary>
    ''' Marks a Linx service that serves market data.
    ''' </summary>
    Public Interface LinxData
    End Interface
End Namespace
