Namespace Provider.Security
    ''' <summary>
    ''' The credentials a provider signs in with.
    ''' </summary>
    <Serializable>
    Public Class AuthenticationInfo
    End Class
End Namespace
