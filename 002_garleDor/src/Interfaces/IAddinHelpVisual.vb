' Pairs an optional help Image with a flag that callers can check before using it.
Imports System.Drawing

Namespace Interfaces
Public Interface IAddinHelpVisual

    ReadOnly Property HelpVisual As Image
    ReadOnly Property HasHelpVisual As Boolean

End Interface

End Namespace
