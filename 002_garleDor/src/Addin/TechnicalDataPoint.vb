Namespace Addin
''' <summary>
''' A point of a technical study: the time as ticks and the value.
''' </summary>
<Serializable>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
<System.Runtime.InteropServices.ComVisible(True)>
Public Class TechnicalDataPoint

    Public Sub New(ex As Long, ey As Double)
        Me.X = ex
        Me.Y = ey
    End Sub

    Public X As Long
    Public Y As Double

End Class
End Namespace
