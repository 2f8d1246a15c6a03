' Analysis window add-in: class info, startup UI, icon and dispose tracking, plus its
' AddInConnectionAnalysis link exposed as garleDor.
Imports garleDor.Addin

Namespace Interfaces
Public Interface IAddInAnalysisWindow
    Inherits IAddinClassInfo, IStartUpUI, IAddinIcon, IDisposed, IDisposable
    Property garleDor As AddInConnectionAnalysis

End Interface

End Namespace
