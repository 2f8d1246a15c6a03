' Carries one untyped value produced by a property extension, set through the constructor or the
' property; the parameterless constructor leaves it Nothing.
Imports System.Runtime.InteropServices
Namespace Addin
<Serializable>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public NotInheritable Class PropertyExtensionOutputItem
    Inherits Abstracts.BaseAbstract
    Public Sub New()
    End Sub

    Public Sub New(ePropertyExtensionValue As Object)
        PropertyExtensionValue = ePropertyExtensionValue
    End Sub
    Public Property PropertyExtensionValue As Object

End Class
End Namespace
