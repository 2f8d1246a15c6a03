' Lets callers ask whether the implementing object reports itself as disposed.
Namespace Interfaces
    Public Interface IDisposed
        Function IsDisposed() As Boolean
    End Interface
End Namespace
