' Analysis window solution add-in with the same members as IAddInAnalysisWindow, including an
' AddInConnectionAnalysis link.
Imports garleDor.Addin

Namespace Interfaces
Public Interface IAddInAnalysisWindowSolution
    Inherits IAddinClassInfo, IStartUpUI, IAddinIcon, IDisposed, IDisposable
    Property garleDor As AddInConnectionAnalysis


End Interface

End Namespace
