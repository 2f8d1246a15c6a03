' Receives an AddinClassInfo and returns a Boolean result.
Imports garleDor.Addin

Namespace Interfaces
    Public Interface IValidateAndModifyAddin
        Function ValidateAndModifyAddin(e As AddinClassInfo) As Boolean

    End Interface
End Namespace
