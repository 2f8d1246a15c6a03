' A single parameterless callback invoked before data-form binding takes place.
Imports garleDor.Addin

Namespace Interfaces
    Public Interface IHandleOnBeforeDataFormBinding
        Sub OnBeforeDataFormBinding()
    End Interface
End Namespace
