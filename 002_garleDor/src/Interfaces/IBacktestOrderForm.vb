' Order form for backtests: adds an optimization-controls flag and market condition references
' keyed by string.
Imports garleDor.Abstracts

Namespace Interfaces
Public Interface IBacktestOrderForm
    Inherits IOrderForm

    Property AppendOptimizationControls As Boolean
    Property Conditions As Dictionary(Of String, MarketConditionSettingReference)
End Interface

End Namespace
