' Exposes a read-write Decimal named TotalFilledOutstanding.
Namespace Interfaces
    Public Interface IEntryOrderInfo
        Property TotalFilledOutstanding As Decimal
    End Interface

End Namespace
