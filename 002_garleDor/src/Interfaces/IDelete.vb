' Pairs a CanDelete check, which callers can query first, with the Delete action.
Namespace Interfaces
    Public Interface IDelete
        Function CanDelete() As Boolean
        Sub Delete()
    End Interface

End Namespace
