' Option side; Call is bracketed because it is a Visual Basic keyword.
Namespace Enums
Public Enum EnumOptionCallPut
    [Call]
    Put
End Enum

End Namespace
