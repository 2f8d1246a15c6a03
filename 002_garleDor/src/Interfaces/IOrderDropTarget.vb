Imports garleDor.Abstracts

Namespace Interfaces
    ''' <summary>
    ''' To accept order drops
    ''' </summary>
    Public Interface IOrderDropTarget
        ''' <summary>
        ''' Accepts an OrderBase rather than the Order type used elsewhere.
        ''' </summary>
        Sub OnOrderDrop(o As Abstracts.OrderBase)

    End Interface
End Namespace
