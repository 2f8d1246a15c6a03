' Holds the SignalOutputItem signal type chosen for an add-in input.
Imports garleDor.Addin

Namespace Interfaces
Public Interface IAddinInputSignals

    Property Signals As SignalOutputItem.EnumSignalType
End Interface

End Namespace
