' Returns the full list of PropertyInfoShell objects that an implementer maps.
Imports garleDor.Data

Namespace Interfaces
    Public Interface IMapMultipleProperties
        Function GetAllProperties() As List(Of PropertyInfoShell)


    End Interface
End Namespace
