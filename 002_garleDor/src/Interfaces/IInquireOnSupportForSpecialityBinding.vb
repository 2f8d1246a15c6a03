' Declares an event whose handlers set the ByRef Supported flag for a source object.
Namespace Interfaces
    Public Interface IInquireOnSupportForSpecialityBinding
        Event OnInquireOnSupportForSpecialityBinding(SourceObject As Object, ByRef Supported As Boolean)

    End Interface
End Namespace
