' Declares a parameterless OnFormChanged event that implementers raise.
Namespace Interfaces
    Public Interface IFormDataChanged
        Event OnFormChanged()
    End Interface
End Namespace
