' Exposes read-only AddinClassInfo describing an add-in class.
Imports garleDor.Addin

Namespace Interfaces
Public Interface IAddinClassInfo

    ReadOnly Property AddinInfo As AddinClassInfo
End Interface

End Namespace
