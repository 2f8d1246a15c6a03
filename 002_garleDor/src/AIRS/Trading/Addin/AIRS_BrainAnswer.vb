Namespace AIRS.Trading.Addin
Public Class AIRS_BrainAnswer
    ''' <summary>
    ''' Answers can be represented in a datetime, double value pattern
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Rows As New Dictionary(Of DateTime, Double)
    ''' <summary>
    ''' Dictionary.Add throws if this date is already present, so each date may appear once per
    ''' answer.
    ''' </summary>
    Public Sub Add(ByVal d As DateTime, ByVal v As Double)
        Rows.Add(d, v)
    End Sub
End Class
End Namespace
