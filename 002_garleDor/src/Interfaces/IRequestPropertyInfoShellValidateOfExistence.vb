' Declares an event whose handlers set the ByRef exist flag for a given PropertyInfoShell.
Imports garleDor.Data

Namespace Interfaces
    Public Interface IRequestPropertyInfoShellValidateOfExistence
        Event OnRequestPropertyInfoShellValidateOfExistence(e As PropertyInfoShell, ByRef exist As Boolean)

    End Interface
End Namespace
