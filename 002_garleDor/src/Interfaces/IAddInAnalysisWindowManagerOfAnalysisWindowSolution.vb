' Holds the AddinClassInfo list describing the available analysis window solutions.
Imports garleDor.Addin

Namespace Interfaces
Public Interface IAddInAnalysisWindowManagerOfAnalysisWindowSolution

    Property AnalysisWindowSolutions As List(Of AddinClassInfo)
End Interface

End Namespace
