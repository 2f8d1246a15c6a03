' Adds a protected PrivateKey string to BaseAbstract for subclasses to use.
Imports System.Runtime.InteropServices
Namespace Abstracts
<Serializable>
<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
Public Class SecureBaseAbstract : Inherits BaseAbstract
    Protected PrivateKey As String
End Class
End Namespace
