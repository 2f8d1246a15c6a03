' Sealed output of a property extension that wraps one PropertyExtensionOutputItem. The
' constructor supplies an empty item, so HasData is True on a new instance unless Data is later
' set to Nothing.
Imports System.Runtime.InteropServices
Namespace Addin
<Serializable>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public NotInheritable Class PropertyExtensionOutput
    Inherits OutputTechnicalBase

    Public Overrides Function HasData() As Boolean
        Return Data IsNot Nothing
    End Function
    Public Sub New()

        If Data Is Nothing Then Data = New PropertyExtensionOutputItem
    End Sub

    Public Property Data As PropertyExtensionOutputItem

End Class
End Namespace
