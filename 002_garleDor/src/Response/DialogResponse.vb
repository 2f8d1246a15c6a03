Imports System.Windows.Forms

Namespace Response

<Serializable>
Public Class DialogResponse(Of T)
    Inherits GenericResponse(Of T)

    Public Sub New()
        ' Defaults to OK. A cancel result must be set explicitly.
        Me.DialogResult = DialogResult.OK
    End Sub

    Public Sub New(data As T)
        Me.DialogResult = DialogResult.OK
        ' Data is assigned after the OK default.
        Me.Data = data
    End Sub

    Public Overridable Property DialogResult As DialogResult

End Class
End Namespace
