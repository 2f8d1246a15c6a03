' Returns one SystemStateReportItem from the implementer.
Imports garleDor.Abstracts

Namespace Interfaces
    Public Interface IReportSystemStateItem

        Function GetSystemStateReportItem() As SystemStateReportItem
    End Interface
End Namespace
