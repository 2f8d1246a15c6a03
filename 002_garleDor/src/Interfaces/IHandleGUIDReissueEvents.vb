Namespace Interfaces
    ''' <summary>
    ''' in the event of data load issued, allows addin to update inputs that itself references.
    ''' </summary>
    Public Interface IHandleGUIDReissueEvents
        ''' <summary>
        ''' HandleGUIDReissue maps one old GUID to its new one; Initialize and Complete frame the
        ''' batch.
        ''' </summary>
        Sub Initialize()
        Sub HandleGUIDReissue(OldGUID As String, NewGUID As String)
        Sub Complete()

    End Interface

End Namespace
