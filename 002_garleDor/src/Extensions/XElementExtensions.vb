Imports System.Runtime.CompilerServices

''' <summary>
''' SuperSubBaseAbstract's XML helpers as extensions of XElement.
''' </summary>
Public Module XElementExtensions

    ''' <summary>
    ''' Adds data under a child element named key, which LoadByKey and GetLoadByKey read back.
    ''' </summary>
    <Extension>
    Public Sub SaveToByKey(e As XElement, key As String, data As XElement)
        Abstracts.SuperSubBaseAbstract.SaveToByKey(e, key, data)
    End Sub

End Module
