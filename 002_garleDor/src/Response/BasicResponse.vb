Imports System.Runtime.InteropServices
Imports garleDor.Abstracts

Namespace Response

''' <summary>
''' The result of a call: its Errors, empty when the call succeeded.
''' </summary>
<Serializable>
<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
Public Class BasicResponse

    Public Sub New()
    End Sub

    Public Property Errors As New Errors

    Public Function HasErrors() As Boolean
        Return Errors.HasErrors
    End Function

    Public Overridable Sub ClearErrors()
        Errors.Clear()
    End Sub

    Public Sub AddError(e As Errors)
        Errors.Add(e)
    End Sub

End Class
End Namespace
