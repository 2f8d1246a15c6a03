' Declares a single parameterless StartUpUI method.
Namespace Interfaces
    Public Interface IStartUpUI
        Sub StartUpUI()

    End Interface
End Namespace
