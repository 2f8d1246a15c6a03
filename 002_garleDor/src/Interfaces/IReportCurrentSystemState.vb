' Returns a SystemStateReport, paired with a Boolean check on whether a report is available.
Imports garleDor.Abstracts

Namespace Interfaces
    Public Interface IReportCurrentSystemState
        Function GetSystemStateReport() As SystemStateReport
        Function IHaveSystemStateReport() As Boolean
    End Interface
End Namespace
