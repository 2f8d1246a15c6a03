Imports garleDor.Abstracts

Namespace Interfaces
    ''' <summary>
    ''' To accept quote drops
    ''' </summary>
    Public Interface IQuoteDropTarget
        ''' <summary>
        ''' Receives the dropped Quote object.
        ''' </summary>
        Sub OnQuoteDrop(q As Quote)

    End Interface
End Namespace
