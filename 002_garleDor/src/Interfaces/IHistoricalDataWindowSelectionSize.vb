' Exposes a read-write Integer selection window size named Selection_Window_Size.
Namespace Interfaces
    Public Interface IHistoricalDataWindowSelectionSize
        Property Selection_Window_Size As Integer

    End Interface
End Namespace
