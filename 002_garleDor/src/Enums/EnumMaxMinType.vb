' Chooses between the maximum (0) and the minimum (1).
Namespace Enums
Public Enum EnumMaxMinType
    [Maximum]
    [Minimum]
End Enum

End Namespace
