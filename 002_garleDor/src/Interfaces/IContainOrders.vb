' Declares a read-only ObservableCollection of Order items that an implementer exposes.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports garleDor.Abstracts

Namespace Interfaces
    Public Interface IContainOrders
        ReadOnly Property Orders As ObservableCollection(Of Order)
    End Interface
End Namespace
