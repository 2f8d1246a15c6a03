Namespace AIRS.Trading.Addin
Public Class AIRS_BrainAnswers
    ''' <summary>
    ''' Comparing the outputs of answers from multiple networks
    ''' </summary>
    Inherits garleDor.Abstracts.BaseAbstract
    Public Property AnswerColumns As New List(Of AIRS_BrainAnswer)
    ''' <summary>
    ''' Each element of l goes to the column at the same index. Columns grow to the widest row seen
    ''' and never shrink.
    ''' </summary>
    Public Sub AddAnswersRow(ByVal d As DateTime, ByVal l As List(Of Double))
        Dim count As Int32 = l.Count
        ' An empty list adds nothing and creates no columns.
        If count = 0 Then Exit Sub 'there is not data to add to the collection 
        'Add answer columns to the dataset
        If Me.AnswerColumns.Count < count Then
            'No reason to add to columns or anything else 
            ' just add columns to the outputs
            While (Me.AnswerColumns.Count <> count)
                Me.AnswerColumns.Add(New AIRS_BrainAnswer)
            End While
        End If
        ' use the list l to add the the answers 
        ' based on the min(lAnswerColumns.count , l.count)
        For i = 0 To count - 1
            Me.AnswerColumns(i).Add(d, l(i))
        Next

    End Sub
End Class
End Namespace
