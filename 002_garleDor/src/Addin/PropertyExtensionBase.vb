' Abstract add-in base for property extensions; its overridable GetData ignores the input and
' returns a new, default PropertyExtensionOutput.
Namespace Addin
<Serializable>
Public MustInherit Class PropertyExtensionBase
    Inherits AddinBase
    Implements IPropertyExtensionAddin
    Public Overridable Function GetData(e As PropertyExtensionInput) As PropertyExtensionOutput Implements IPropertyExtensionAddin.GetData
        Return New PropertyExtensionOutput
    End Function

End Class
End Namespace
