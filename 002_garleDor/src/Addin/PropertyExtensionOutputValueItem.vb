' A descriptive record with a title, key and description, plus a nested enum of two reusable key
' names; no code here links the enum to the Key string.
Imports System.Runtime.InteropServices
Namespace Addin
<Serializable>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public NotInheritable Class PropertyExtensionOutputValueItem
    Inherits Abstracts.BaseAbstract
    Public Enum EnumGenericReusableKeys
        [Last_Value]
        [First_Value]
    End Enum
    Public Property Title As String
    Public Property Key As String
    Public Property Description As String
End Class
End Namespace
