Namespace Interfaces
    ''' <summary>
    ''' A form that edits an order.
    ''' </summary>
    Public Interface IOrderForm
    End Interface
End Namespace
