Imports garleDor.Arguments
Namespace Interfaces
    ''' <summary>
    ''' A nasty implementation, but cloned from the windows open dialog event handle implementation
    ''' </summary>
    Public Interface IRequestAddinEditorContext
        ''' <summary>
        ''' The event passes the context ByRef, so a handler can replace it.
        ''' </summary>
        Event OnRequestAddinContext(ByRef e As AddinEditorContext)
        Function GetAddinEditorContext() As AddinEditorContext
    End Interface
End Namespace
