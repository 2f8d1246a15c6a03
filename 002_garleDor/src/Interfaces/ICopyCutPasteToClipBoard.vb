' Pairs each clipboard action (copy, paste and cut) with a Boolean check that callers can query
' before invoking that action.
Namespace Interfaces
    Public Interface ICopyCutPasteToClipBoard
        Function CanCopyToClipBoard() As Boolean
        Sub CopyToClipBoard()
        Function CanPasteFromClipBoard() As Boolean
        Sub PasteFromClipBoard()
        Function CanCutToClipBoard() As Boolean
        Sub CutToClipBoard()
    End Interface
End Namespace
