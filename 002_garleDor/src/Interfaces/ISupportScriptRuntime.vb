' Exposes a read-write runtime mode typed as AddInConnectionBase.EnumRuntimeMode.
Imports garleDor.Addin

Namespace Interfaces
    Public Interface ISupportScriptRuntime
        Property Runtime_Mode As AddInConnectionBase.EnumRuntimeMode
    End Interface
End Namespace
