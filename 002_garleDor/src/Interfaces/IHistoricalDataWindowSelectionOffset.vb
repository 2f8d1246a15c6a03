' Exposes a read-write Integer selection shift named Selection_Shift.
Namespace Interfaces
    Public Interface IHistoricalDataWindowSelectionOffset
        Property Selection_Shift As Integer

    End Interface
End Namespace
