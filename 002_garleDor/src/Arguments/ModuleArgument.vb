' Pairs an order with a module name and an optional list of value overrides. The ValueOverrides
' getter creates the list lazily. HasValueOverrides and GetValueOverridesOrNull read the backing
' field instead, so asking never creates it.
Imports garleDor.Abstracts

Namespace Arguments
    <Serializable()> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class ModuleArgument
        Private _OrderReference As Order
        Public Property OrderReference() As Order
            Get
                Return _OrderReference
            End Get
            Set(ByVal value As Order)
                _OrderReference = value
            End Set
        End Property

        Private _ModuleName As String
        Public Property ModuleName() As String
            Get
                Return _ModuleName
            End Get
            Set(ByVal value As String)
                _ModuleName = value
            End Set
        End Property

        Public Function GetValueOverridesOrNull() As List(Of IOverrideValue)
            ' Returns Nothing rather than an empty list when there are no overrides.
            If Me.HasValueOverrides Then
                Return _ValueOverrides
            End If
            Return Nothing
        End Function

        Private _ValueOverrides As List(Of IOverrideValue)
        Public Property ValueOverrides() As List(Of IOverrideValue)
            Get
                If _ValueOverrides Is Nothing Then
                    _ValueOverrides = New List(Of IOverrideValue)
                End If
                Return _ValueOverrides
            End Get
            Set(ByVal value As List(Of IOverrideValue))
                ' Assigning Nothing resets the list, and the next read of ValueOverrides creates a
                ' new empty one.
                _ValueOverrides = value
            End Set
        End Property
        Public Function HasValueOverrides() As Boolean
            Return _ValueOverrides IsNot Nothing AndAlso _ValueOverrides.Any
        End Function
    End Class

End Namespace
