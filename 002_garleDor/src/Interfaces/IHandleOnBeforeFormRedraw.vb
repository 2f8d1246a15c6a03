Namespace Interfaces
    ''' <summary>
    ''' Enables addin to make changes to data before form redraw event fires
    ''' </summary>
    Public Interface IHandleOnBeforeFormRedraw

        ''' <summary>
        ''' Takes no arguments, so any change must be made to the addin's own state.
        ''' </summary>
        Sub OnBeforeFormRedraw()

    End Interface
End Namespace
