' Amount units; both enums share Money = 0 and Ticks = 4, so an integer cast between them keeps
' Money and Ticks.
Imports garleDor.Derivatives

Namespace Enums
Public Enum EnumAmountUnit
    Money
    Percentage
    Ticks = 4
End Enum

Public Enum EnumAmountUnitSimple
    Money
    Ticks = 4
End Enum

End Namespace
