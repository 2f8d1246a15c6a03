' Declares a read-only ObservableCollection of MarketCondition items that an implementer exposes.
Imports System.Collections.ObjectModel
Imports garleDor.Abstracts

Namespace Interfaces
    Public Interface IContainConditions
        ReadOnly Property Conditions As ObservableCollection(Of MarketCondition)
    End Interface
End Namespace
