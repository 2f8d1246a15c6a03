' Declares an override hook: OverrideValue takes any Object, alongside a PropertyName and an
' untyped Value.
Namespace Arguments
Public Interface IOverrideValue
    Sub OverrideValue(ByVal i As Object)
    Property PropertyName As String
    Property Value As Object

End Interface
End Namespace
