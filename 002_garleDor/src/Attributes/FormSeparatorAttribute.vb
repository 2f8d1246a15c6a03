' Attribute carrying display settings for a separator placed beside a form property: an optional
' title, whether it appears below, whether it can expand, or whether it is only a spacer.
Imports garleDor.Abstracts
Imports System.Runtime.InteropServices

Namespace Attributes
<System.Serializable()>
<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
Public Class FormSeparatorAttribute
    Inherits System.Attribute

    'ctors
    Public Sub New()
    End Sub

    Public Sub New(below As Boolean)
        ShowBelow = below
    End Sub

    Public Sub New(below As Boolean, SeparatorTitle As String)
        ShowBelow = below
        Title = SeparatorTitle
    End Sub

    Public Sub New(below As Boolean, SeparatorTitle As String, isExpandable As Boolean)
        ShowBelow = below
        Title = SeparatorTitle
        Expandable = isExpandable
    End Sub

    Public Sub New(SeparatorTitle As String)
        Title = SeparatorTitle
    End Sub

    Public Property Title As String

    ''' <summary>
    ''' Defaults to True, so every constructor except the three-argument one leaves the separator
    ''' expandable.
    ''' </summary>
    Public Property Expandable As Boolean = True

    Public Property IsSpacerOnly As Boolean

    Public Property ShowBelow As Boolean

End Class
End Namespace
