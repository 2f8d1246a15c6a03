Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace Abstracts
''' <summary>
''' One print of a symbol's time and sales.
''' </summary>
<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
<Bindable(True)>
Public Class TimeSalesItem
    Inherits BaseAbstract

    Public Sub New()
    End Sub

    Public Sub New(ByVal e As XElement)
        Me.Load(e)
    End Sub

    Public Property [Date] As Date

End Class
End Namespace
