Imports garleDor.Abstracts

Namespace Interfaces
    ''' <summary>
    ''' Takes no arguments, so any defaults come from the implementer.
    ''' </summary>
    Public Interface INewOrderForm
        ''' <summary>
        ''' Launch a new order form
        ''' </summary>
        Sub NewForm()

    End Interface
End Namespace
