' Exposes a read-write Boolean flag named Selection_Window_All_Candles_Required.
Namespace Interfaces
    Public Interface IHistoricalDataWindowSelectionAllCandlesRequired
        Property Selection_Window_All_Candles_Required As Boolean

    End Interface
End Namespace
