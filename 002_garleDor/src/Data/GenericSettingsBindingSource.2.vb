Imports System.Dynamic

Namespace Data
''' <summary>
''' Settings bag in which each late-bound member name is a dictionary key.
''' </summary>
<Serializable()>
<ComponentModel.Bindable(True)>
Public Class GenericSettingsBindingSource
    Inherits DynamicObject

    Public ReadOnly Property Count As Integer
        Get
            Return dictionary.Count
        End Get
    End Property

    Public Overrides Function TryGetMember(binder As GetMemberBinder, ByRef result As Object) As Boolean
        Dim name As String = binder.Name
        ' An unknown name returns False, so a late-bound read of it fails.
        Return dictionary.TryGetValue(name, result)
    End Function

    Public Overrides Function TrySetMember(ByVal binder As SetMemberBinder, ByVal value As Object) As Boolean
        ' Every value is stored as text, e.g. 5 reads back as "5".
        dictionary(binder.Name) = CStr(value)
        Return True
    End Function

    ' Dictionary to hold property values.
    Private dictionary As New Dictionary(Of String, String)
    ''' <summary>
    ''' Uses the caller's dictionary itself, so later sets show up there too.
    ''' </summary>
    Public Sub New(e As Dictionary(Of String, String))
        dictionary = e
    End Sub
End Class
End Namespace
