' Declares a serializable custom attribute that holds one free-text Description, which is set as a
' named argument.
Imports System
Namespace Attributes
<Serializable()>
Public Class InversionDescriptionAttribute : Inherits Attribute

    Private _Description As String

    Public Sub New()
    End Sub

    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

End Class
End Namespace
