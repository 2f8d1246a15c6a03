Imports garleDor.Abstracts

Namespace Interfaces
    ''' <summary>
    ''' TO handle a preview order request from environment
    ''' </summary>
    Public Interface IPreviewOrder

        ''' <summary>
        ''' Called with the preview result as a PreviewOrderArgument.
        ''' </summary>
        Sub OnComplete(c As PreviewOrderArgument)

    End Interface
End Namespace
