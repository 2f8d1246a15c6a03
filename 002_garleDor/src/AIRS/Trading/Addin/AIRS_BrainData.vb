Namespace AIRS.Trading.Addin
Public Class AIRS_BrainData
    Inherits garleDor.Abstracts.BaseAbstract
    ''' <summary>
    ''' Input Rows is an input column with a datetime stamp
    ''' This is what we expect our expected outputs to be
    ''' </summary>
    ''' <remarks></remarks>
    Public Property InputRows As New Dictionary(Of DateTime, List(Of Double))
    ''' <summary>
    ''' Output Rows is an input column separated and sorted with a date time stamp
    '''This is what we expect the network to learn how to solve
    ''' </summary>
    ''' <remarks></remarks>
    Public Property OutputRows As New Dictionary(Of DateTime, List(Of Double))
    ''' <summary>
    ''' A duplicate date throws. The list is stored by reference, so later edits to l show up here.
    ''' </summary>
    Public Sub AddOutputRow(ByVal d As DateTime, ByVal l As List(Of Double))
        Me.OutputRows.Add(d, l)
    End Sub
    Public Sub AddInputRow(ByVal d As DateTime, ByVal l As List(Of Double))
        Me.InputRows.Add(d, l)
    End Sub

    ''' <summary>
    ''' Outputs are merged before inputs, so a duplicate date among the inputs throws after all
    ''' outputs have already been appended. The row lists are shared with t, not copied.
    ''' </summary>
    Public Sub Append(ByVal t As AIRS_BrainData)
        For Each x In t.OutputRows
            Me.OutputRows.Add(x.Key, x.Value)
        Next
        For Each x In t.InputRows
            Me.InputRows.Add(x.Key, x.Value)
        Next
    End Sub


End Class
End Namespace
