' Adds a property mapping, removes one, or removes all of them; each call takes a single
' PropertyMappingReference.
Namespace Interfaces
    Public Interface IHandlePropertyExtensionMapRequest
        Sub AddProperty(ByVal p As Data.PropertyMappingReference)
        Sub RemoveProperty(ByVal p As Data.PropertyMappingReference)
        Sub RemoveAllProperty(ByVal p As Data.PropertyMappingReference)

    End Interface
End Namespace
