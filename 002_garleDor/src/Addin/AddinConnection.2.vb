Imports System.ServiceModel
Imports WebInterface

Namespace Addin
    <Serializable()> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class AddInConnection : Inherits AddInConnectionBase
        Public Sub New()
        End Sub

        Public Sub New(m As Object)
            MyBase.New(m)
        End Sub

        ''' <summary>
        ''' ReportProgress only raises values from 0 to 100.
        ''' </summary>
        Public Event OnProgress(ByVal e As Integer)

        ''' <summary>
        ''' Out-of-range values are clamped, not rejected: 150 becomes 100 and -5 becomes 0.
        ''' </summary>
        Public Sub ReportProgress(ByVal e As Integer)
            If e < 0 Then e = 0
            If e > 100 Then e = 100
            RaiseEvent OnProgress(e)
        End Sub

        ''' <summary>
        ''' Read from Script on every access, so polling sees changes.
        ''' </summary>
        Public ReadOnly Property CancelScript As Boolean
            Get
                Return Script.CancelScript
            End Get
        End Property
    End Class
    
 
End Namespace
