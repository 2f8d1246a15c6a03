Namespace Interfaces
    ''' <summary>
    ''' To answer question on whether an addin have data supplied
    ''' </summary>
    Public Interface IHaveData
        ''' <summary>
        ''' Lets callers skip an addin before any data has been supplied.
        ''' </summary>
        Function HasData() As Boolean

    End Interface
End Namespace
