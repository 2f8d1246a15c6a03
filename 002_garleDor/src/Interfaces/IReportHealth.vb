Namespace Interfaces
    ''' <summary>
    ''' Indicates that a component is able to report on it's health.
    ''' </summary>
    Public Interface IReportHealth

        ''' <summary>
        ''' Report on the health of the component
        ''' </summary>
        ''' <returns>True if healthy or false if not (unhealthy)</returns>
        Function IsHealthy() As Boolean
    End Interface
End Namespace
