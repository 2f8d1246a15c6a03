' Amount units with spread- and ATR-relative percentages; Money 0, Percentage 1 and Ticks 4 match
' the values in EnumAmountUnit.
Namespace Enums
Public Enum EnumAmountUnitAdvanced
    [Money]
    [Percentage]
    [Percentage_Of_Spread]
    [Percentage_Of_ATR]
    [Ticks]
End Enum
End Namespace
