Imports garleDor.Data

Namespace Interfaces
    ''' <summary>
    ''' Suported by addin, this allows Addin to conjure a PropertyInfo for a proeprty that does not exist in the class, but named by a individually generated property
    ''' </summary>
    Public Interface IDataFormGeneratePropertyInfo
        ''' <summary>
        ''' Returns a PropertyInfoShell rather than a PropertyInfo because the named property has no
        ''' real member.
        ''' </summary>
        Function GeneratePropertyInfo(ByVal PropertyName As String) As PropertyInfoShell
    End Interface
End Namespace
