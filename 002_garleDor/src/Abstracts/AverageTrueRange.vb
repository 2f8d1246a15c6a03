Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace Abstracts
''' <summary>
''' The average true range that an AverageTrueRangeRequest asks for.
''' </summary>
<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
<Bindable(True)>
Public Class AverageTrueRange
    Inherits BaseAbstract

End Class
End Namespace
