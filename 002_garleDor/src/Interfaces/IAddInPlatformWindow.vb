' Platform window add-in: the shared add-in members plus window setup and layout, linked through
' an AddInConnection.
Imports garleDor.Addin

Namespace Interfaces
Public Interface IAddInPlatformWindow
    Inherits IAddinClassInfo, IStartUpUI, IAddinIcon, IWindowsSetup, IDisposed, IDisposable, garleDor.Interfaces.ILayout
    Property garleDor As AddInConnection

End Interface

End Namespace
