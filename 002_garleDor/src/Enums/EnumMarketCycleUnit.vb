' Time unit for a market cycle; Minute is pinned to 3, so value 2 is unused and Hour is 4.
Imports garleDor.Derivatives

Namespace Enums
Public Enum EnumMarketCycleUnit
    Millisecond
    Second
    Minute = 3
    Hour
End Enum

End Namespace
