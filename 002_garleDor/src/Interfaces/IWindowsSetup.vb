' Exposes a read-only WindowsSetup provided by the implementer.
Imports garleDor.Abstracts


Namespace Interfaces
    Public Interface IWindowsSetup
        ReadOnly Property WindowSetup() As WindowsSetup
    End Interface
End Namespace
