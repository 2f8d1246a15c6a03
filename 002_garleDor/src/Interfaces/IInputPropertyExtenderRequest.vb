Imports garleDor.Data

Namespace Interfaces
    ''' <summary>
    ''' Handlers receive the list and can add InputPropertyExtender entries to it; the list itself
    ''' carries the reply.
    ''' </summary>
    Public Interface IInputPropertyExtenderRequest
        ''' <summary>
        '''  -- this event is setup to enable the container to determine PropExt status, and addin request PropExt possiblities
        '''  -- to aid in establish fro the addin side what types of objects the addin needs to extend
        ''' </summary>
        Event OnInputPropertyExtenderRequest(e As List(Of InputPropertyExtender), SourceObject As Object, p As PropertyInfoShell)
    End Interface
End Namespace
