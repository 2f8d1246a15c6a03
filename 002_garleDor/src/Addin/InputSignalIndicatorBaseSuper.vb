Imports System.Runtime.InteropServices

Namespace Addin
''' <summary>
''' The input shared by the add-ins that act on another add-in's signal (notifications, property
''' extensions).
''' </summary>
<Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class InputSignalIndicatorBaseSuper
    Inherits InputBase

End Class
End Namespace
