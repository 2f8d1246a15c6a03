' Holds a list of input-and-add-in references for an indicator selection. The list is created
' empty on first read, so callers can add to it directly.
Namespace Arguments
    Public Class IndicatorSelectorRequest
        Private _Solutions As List(Of Addin.InputAndAddinReference)
        Public ReadOnly Property Solutions() As List(Of Addin.InputAndAddinReference)
            Get
                If _Solutions Is Nothing Then
                    _Solutions = New List(Of Addin.InputAndAddinReference)
                End If
                Return _Solutions
            End Get
        End Property
    End Class
End Namespace
