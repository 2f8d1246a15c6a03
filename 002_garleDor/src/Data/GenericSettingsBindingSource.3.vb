Imports System.ComponentModel
Imports System.Dynamic

Namespace Data

    <Serializable(), Bindable(True)> _
    Public Class GenericSettingsBindingSource
        Inherits DynamicObject

        Public Sub New(ByVal e As Dictionary(Of String, String))
            ' Keeps the caller's dictionary itself, so changes are shared.
            dictionary = e
        End Sub

        Public dictionary As New Dictionary(Of String, String)

        Public ReadOnly Property Count() As Integer
            Get
                Return dictionary.Count
            End Get
        End Property

        Public Overrides Function TryGetMember(ByVal binder As GetMemberBinder, ByRef result As Object) As Boolean
            Dim name As String = binder.Name
            ' An unknown name returns False, so the dynamic lookup fails.
            Return dictionary.TryGetValue(name, result)
        End Function

        Public Overrides Function TrySetMember(ByVal binder As SetMemberBinder, ByVal value As Object) As Boolean
            ' Adds the name if absent, otherwise overwrites it; the value is converted to String
            ' to fit the dictionary.
            dictionary(binder.Name) = value
            Return True
        End Function

    End Class

End Namespace
