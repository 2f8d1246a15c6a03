' Tracks a file-loaded add-in: its loaded AddinBase state, a file-changed flag, and the
' AddinFromFileHelper watching it.
Imports garleDor.Addin

Namespace Interfaces
Public Interface IAddinFromFileWithUpdate
#Region "Property"
    Property LoadedAddinState As AddinBase
    Property FileHasChanged As Boolean
    Property FileWatcher As AddinFromFileHelper
#End Region


End Interface

End Namespace
