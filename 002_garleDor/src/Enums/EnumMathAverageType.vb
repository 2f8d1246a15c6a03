' Lists statistic choices: averages and spread measures, extremes and sum, first and last items,
' quartiles and percentiles, and outlier-removing variants.
Imports garleDor.Derivatives

Namespace Enums
Public Enum EnumMathAverageType
    [Average]
    [Median]
    [Mode_First]
    [Mode_Last]
    [Interquartile_Range]
    [Population_Kurtosis]
    [Population_Standard_Deviation]
    [Standard_Deviation]
    [Variance]
    ''' <summary>
    ''' MAX is pinned to 10, so 9 is unused; MIN and Sum are fixed at 11 and 12, and First through
    ''' Percentile_70 follow as 13 to 24.
    ''' </summary>
    [MAX] = 10
    [MIN] = 11
    [Sum] = 12

    [First]
    [Last]
    [Lower_Quartile]
    [Upper_Quartile]
    [Percentile_10]
    [Percentile_20]
    [Percentile_25]
    [Percentile_30]
    [Percentile_40]
    [Percentile_50]
    [Percentile_60]
    [Percentile_70]

    ''' <summary>
    ''' Pinned at 37, leaving 25 to 36 unused; Percentile_80 to Percentile_100 follow as 38 to 40.
    ''' </summary>
    [Percentile_75] = 37
    [Percentile_80]
    [Percentile_90]
    [Percentile_100]

    ''' <summary>
    ''' Outlier-removing variants are fixed at 100, 110 and 120, with Average_Remove_Outliers
    ''' following at 121.
    ''' </summary>
    [MAX_Remove_Outliers] = 100
    [MIN_Remove_Outliers] = 110
    [Median_Remove_Outliers] = 120
    [Average_Remove_Outliers]

End Enum
End Namespace
