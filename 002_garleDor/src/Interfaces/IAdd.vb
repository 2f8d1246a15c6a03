' Pairs an add action with a CanAdd check that callers can test first.
Namespace Interfaces
Public Interface IAdd
    Function CanAdd() As Boolean
    Sub Add()

End Interface

End Namespace
