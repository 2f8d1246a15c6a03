Imports System
Imports System.Reflection
Imports garleDor.Linx.API.Configuration
Imports garleDor.Linx.API.Interfaces

Namespace Linx.Utility
''' <summary>
''' Shared helpers that decide whether a type counts as a Linx service and build its address.
''' </summary>
Public NotInheritable Class LinxUtility

    ''' <summary>
    ''' Interfaces and non-public classes fail. IsPublic is also False for nested types, even public
    ''' ones.
    ''' </summary>
    Public Shared Function IsLinxServiceObject(t As Type) As Boolean
        ' Abstract classes still pass, because IsClass is True for them, and indirect
        ' implementations through a base class are accepted.
        Return t.IsClass AndAlso
        t.IsPublic AndAlso
        GetType(ILinxServiceProviderBase).IsAssignableFrom(t)
    End Function

    Public Shared Function GetServiceFullAddress(c As LinxServiceConfigurationBase, t As Type) As String
        ' Uses the binding type stored on the configuration itself.
        Return GetServiceFullAddress(c, t, c.BindingType)
    End Function

    Public Shared Function GetServiceFullAddress(c As LinxServiceConfigurationBase, t As Type, b As LinxServiceConfigurationBase.EnumBindingType) As String
        ' For host "h:90" and type Ns.Svc the result is "<protocol>://h:90/Ns.Svc", where
        ' GetProtocol supplies the protocol for b.
        Return String.Format("{0}://{1}/{2}", LinxServiceConfigurationBase.GetProtocol(b), c.Host, t.FullName)
    End Function

End Class
End Namespace
