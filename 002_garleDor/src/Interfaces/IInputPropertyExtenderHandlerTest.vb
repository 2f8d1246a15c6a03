Namespace Interfaces
    ''' <summary>
    ''' Supported is ByRef, so handlers report back by setting it when the event is raised.
    ''' </summary>
    Public Interface IInputPropertyExtenderHandlerTest
        ''' <summary>
        ''' because property is of an object which has not fully initiated, and the mapping have not been given.
        ''' -- this event is setup to enable the addin to determine an intended PropExt
        ''' </summary>
        Event OnInputPropertyExtenderHandlerTest(SourceObject As Object, ByRef Supported As Boolean)

    End Interface
End Namespace
