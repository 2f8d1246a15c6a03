Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace Abstracts
''' <summary>
''' A level 2 snapshot of a symbol's order book, as the data providers stream it.
''' </summary>
<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
<Bindable(True)>
Public Class LimitOrderBook
    Inherits SuperBaseAbstract

End Class
End Namespace
