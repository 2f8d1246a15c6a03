' Two plain COM-visible data holders: CorrdPoint pairs decimal X and Y coordinates, and Range
' pairs a start date with an end date and does not check their order.
Imports System.Runtime.InteropServices

#Region "Request"

Namespace Abstracts
<ComVisible(True)> _
<Serializable()> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class CorrdPoint
    Public Sub New(xi As Decimal, yi As Decimal)
        X = xi
        Y = yi
    End Sub

    Public Sub New()

    End Sub

    Public Property X As Decimal
    Public Property Y As Decimal
End Class

<ComVisible(True)> _
<Serializable()> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class Range
    Public Property Start As Date
    Public Property [End] As Date
End Class

End Namespace
#End Region
