' Exposes cancel conditions as an ObservableCollection of MarketCondition; the property is
' read-only, but the collection itself can still be changed and raises change notifications.
Imports System.Collections.ObjectModel
Imports garleDor.Abstracts

Namespace Interfaces
Public Interface IContainCancelConditions
    ReadOnly Property CancelConditions As ObservableCollection(Of MarketCondition)

End Interface

End Namespace
