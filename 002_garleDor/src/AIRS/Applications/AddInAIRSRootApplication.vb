' Exposes a COM-visible root add-in application that creates its trading application on the first
' read of Trading, built from the inherited Master.
Imports System.Runtime.InteropServices

Namespace AIRS.Applications
<Serializable>
<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
Public Class AddInAIRSRootApplication
    Inherits garleDor.Addin.AddInBaseApplication

    Private _Trading As AIRSTradingApplication

    Public Sub New(ByVal m As Object)
        MyBase.New(m)
    End Sub

    Public ReadOnly Property Trading As AIRSTradingApplication
        Get
            If _Trading Is Nothing Then
                _Trading = New AIRSTradingApplication(Master)
                ' The GUID is copied only at creation, so later changes to CurrentOwnerItemGUID do
                ' not reach an existing Trading instance.
                _Trading.CurrentOwnerItemGUID = CurrentOwnerItemGUID
            End If
            Return _Trading
        End Get
    End Property

    Public Property CurrentOwnerItemGUID As String

End Class
End Namespace
