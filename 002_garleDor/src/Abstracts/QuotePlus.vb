' Sealed Quote subclass that adds CategoryID and a change-notifying Title, built empty or loaded
' from an XElement.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Namespace Abstracts
<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
<Bindable(True)>
Public NotInheritable Class QuotePlus
    Inherits Quote

    Public Sub New()

    End Sub

    Public Sub New(ByVal e As XElement)
        Me.Load(e)
    End Sub

    Public CategoryID As String

    Private _title As String
    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            ' Nothing and empty values are ignored because VB treats Nothing as equal to an empty
            ' string; an unchanged value skips the notification.
            If value <> Nothing AndAlso _title <> value Then
                _title = value
                Me.NotifyChange("Title")
            End If
        End Set
    End Property

End Class
End Namespace
