Namespace Arguments
    '--------------
    'Streaming
    '--------------
    Public Class StreamingSnapShotRequest
        ''' <summary>
        ''' Zero by default.
        ''' </summary>
        Public PurgeTimeOut As TimeSpan = New TimeSpan() 'If there is no lky it stops after this long
        ''' <summary>
        ''' Zero unless set.
        ''' </summary>
        Public QueueLimit As Integer 'Depth of the queue
        Public Frequency As TimeSpan = New TimeSpan() 'How often is it updated or pulled
    End Class
    Public Class Level1StreamingSnapShotRequest : Inherits StreamingSnapShotRequest
        Public Symbol As String
    End Class
    Public Class Level2StreamingSnapShotRequest : Inherits Level1StreamingSnapShotRequest
        ''' <summary>
        ''' Level 2 keeps Symbol from level 1 and adds a book depth of 5 by default.
        ''' </summary>
        Public Depth As Integer = 5
    End Class 
End Namespace
