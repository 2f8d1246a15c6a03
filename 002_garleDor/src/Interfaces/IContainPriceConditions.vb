' Exposes a read-only ObservableCollection of MarketCondition items under the name
' PriceConditions.
Imports System.Collections.ObjectModel
Imports garleDor.Abstracts

Namespace Interfaces
    Public Interface IContainPriceConditions
        ReadOnly Property PriceConditions As ObservableCollection(Of MarketCondition)
    End Interface
End Namespace
