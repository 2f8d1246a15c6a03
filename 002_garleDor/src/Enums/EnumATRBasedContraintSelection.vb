' Lists ways to pick a size constraint: an absolute size, an ATR over all candles or a timed
' window, or a range comparison.
Imports garleDor.Derivatives

Namespace Enums
Public Enum EnumATRBasedContraintSelection

    Use_Absolute_Size

    ATR_All_Candles
    ATR_First_10_Minutes
    ATR_First_15_Minutes
    ATR_First_30_Minutes
    ATR_First_60_Minutes
    ATR_Last_10_Minutes
    ATR_Last_15_Minutes
    ATR_Last_30_Minutes
    ATR_Last_60_Minutes

    ATR_Larger_Range
    ATR_Smaller_Range
    ATR_Largest
    ATR_Smallest

    ''' <summary>
    ''' Statistical choices start at 100; MAX is pinned to 110, leaving 109 unused, and MIN follows
    ''' at 111.
    ''' </summary>
    Average = 100
    Median
    [Mode_First]
    [Mode_Last]
    [Interquartile_Range]
    [Population_Kurtosis]
    [Population_Standard_Deviation]
    [Standard_Deviation]
    [Variance]
    MAX = 110
    MIN
End Enum
End Namespace
