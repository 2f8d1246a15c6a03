' Exposes a read-write Integer property named Period.
Namespace Interfaces
    Public Interface IInputPeriod

        Property Period As Integer
    End Interface
End Namespace
