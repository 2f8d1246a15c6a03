' Receives an untyped object through ConnectFrom.
Namespace Interfaces
    Public Interface IScriptingAddInConnection

        Sub ConnectFrom(e As Object)

    End Interface
End Namespace
