' Declares a non-generic and a generic sameness check, taking an Object or a typed T.
Namespace Interfaces
    Public Interface I_IsTheSame
        Function IsTheSame(t As Object) As Boolean
    End Interface

    Public Interface I_IsTheSame(Of T)
        Function IsTheSame(t As T) As Boolean
    End Interface
End Namespace
