Imports garleDor.Linx.API.Configuration

Namespace Linx.API.Interfaces
    Public Interface ILinxServiceProviderBase
        ''' <summary>
        ''' Connection settings arrive in a ServiceHostConfiguration, while disconnecting takes
        ''' none.
        ''' </summary>
        Sub ConnectService(ByVal e As ServiceHostConfiguration)
        ''' <summary>Needs to be implemented by the addins</summary>
        Sub DisconnectService()
    End Interface
End Namespace
