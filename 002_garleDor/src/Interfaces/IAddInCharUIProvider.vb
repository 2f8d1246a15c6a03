' Chart UI provider add-in: adds window setup and layout to the shared add-in members, and links
' through an AddInConnection.
Imports garleDor.Addin

Namespace Interfaces
Public Interface IAddInCharUIProvider
    Inherits IAddinClassInfo, IStartUpUI, IAddinIcon, IWindowsSetup, IDisposed, IDisposable, garleDor.Interfaces.ILayout
    Property garleDor As AddInConnection

End Interface

End Namespace
