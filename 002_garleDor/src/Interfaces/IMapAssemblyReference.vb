' Exposes two read-write strings that name a mapped assembly DLL and a type name.
Namespace Interfaces
    Public Interface IMapAssemblyReference
        Property MappedAssemblyReferenceDLL As String
        Property MappedAssemblyReferenceTypeName As String


    End Interface
End Namespace
