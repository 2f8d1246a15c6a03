Namespace Interfaces
    ''' <summary>
    ''' An item that is only good for a while after it was made.
    ''' </summary>
    Public Interface ITimeSensitive
        Property DateCreate As Date
    End Interface
End Namespace
