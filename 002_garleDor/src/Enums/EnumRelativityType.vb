' Chooses between an absolute value (0) and a relative one (1).
Imports garleDor.Derivatives

Namespace Enums
Public Enum EnumRelativityType
    Absolute
    Relative
End Enum

End Namespace
