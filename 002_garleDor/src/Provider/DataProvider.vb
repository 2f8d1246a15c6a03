Imports System.Runtime.InteropServices
Imports garleDor.Data
Imports garleDor.Response

Namespace Provider


    ''' <summary>
    '''     For now all Providers should inherit from DataProvider until a new base layer is created for non data providers.
    ''' </summary>
    <ClassInterface(ClassInterfaceType.AutoDual)>
    <ComVisible(True)>
    <Serializable()>
    Public MustInherit Class DataProvider
        Inherits ProviderBase

    End Class

End Namespace
