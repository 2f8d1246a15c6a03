' Stores a property name and a value, and applies them to a target object through
' SetPropertyByName when OverrideValue is called. It implements IOverrideValue, so these overrides
' can sit in lists such as ModuleArgument's ValueOverrides.
Imports garleDor.Abstracts

Namespace Arguments
    <Serializable()>
    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
    Public Class ValueOverride : Inherits BaseAbstract : Implements Arguments.IOverrideValue

        Private _PropertyName As String
        Public Property PropertyName() As String Implements Arguments.IOverrideValue.PropertyName
            Get
                Return _PropertyName
            End Get
            Set(ByVal value As String)
                _PropertyName = value
            End Set
        End Property

        Private _Value As Object
        Public Property Value() As Object Implements Arguments.IOverrideValue.Value
            Get
                Return _Value
            End Get
            Set(ByVal value As Object)
                _Value = value
            End Set
        End Property

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The value comes first, then the property name.
        ''' </summary>
        Public Sub New(ByVal vValue As Object, ByVal pPropertyName As String)
            Me.Value = vValue
            Me.PropertyName = pPropertyName
        End Sub

        Public Sub OverrideValue(i As Object) Implements Arguments.IOverrideValue.OverrideValue
            ' The target i is passed on unchecked, together with the stored name and value.
            SetPropertyByName(i, Me.PropertyName, Me.Value)
        End Sub
    End Class
End Namespace
