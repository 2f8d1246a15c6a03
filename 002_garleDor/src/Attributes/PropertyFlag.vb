' Attribute holding a list of string flags for a property, filled from the constructor's array.
Imports garleDor.Abstracts
Imports System.Runtime.InteropServices

Namespace Attributes
<System.Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class PropertyFlag
    Inherits System.Attribute

    Public ReadOnly Property Flags As New List(Of String)

    Public Sub New(a As String())
        Flags.AddRange(a.ToList)
    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Matches exactly and case-sensitively; duplicates from the array are kept in the list.
    ''' </summary>
    Public Function Contains(s As String) As Boolean
        Return Flags.Contains(s)
    End Function
End Class
End Namespace
