Imports System.Runtime.InteropServices
Imports garleDor.Abstracts

Namespace Response

<Serializable>
<ClassInterface(ClassInterfaceType.AutoDual)> _
<ComVisible(True)>
Public Class GenericResponse(Of T)
    Inherits BasicResponse

#Region "Ctors"

    Sub New()
        '' Nothing
    End Sub

    Sub New(data As T)
        Me.Data = data
    End Sub

    ''' <summary>
    ''' The exception goes into the Errors collection inherited from BasicResponse. Data keeps its
    ''' default value.
    ''' </summary>
    Sub New(e As Exception)
        Me.Errors.Add(e)
    End Sub

    Sub New(e As Errors)
        ' Each error in e is appended, so any existing errors are kept.
        Me.Errors.AddRange(e)
    End Sub

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Actual Data 
    ''' </summary>
    Public Overridable Property Data As T

#End Region

End Class
End Namespace
