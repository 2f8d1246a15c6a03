Imports System.Runtime.InteropServices

Namespace Abstracts
''' <summary>
''' Brackets let the keyword Continue serve as a property name, and it defaults to False.
''' </summary>
<Serializable()>
<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
Public Class OrderCallBackArgument
    Public Property [Continue] As Boolean
End Class
End Namespace
