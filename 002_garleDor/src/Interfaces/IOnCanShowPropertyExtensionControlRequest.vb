' Declares an event whose handlers set the ByRef exist flag for a given PropertyInfoShell and
' source object.
Imports garleDor.Data

Namespace Interfaces
    Public Interface IOnCanShowPropertyExtensionControlRequest

        Event OnCanShowPropertyExtensionControlRequest(e As PropertyInfoShell, Source As Object, ByRef exist As Boolean)

    End Interface
End Namespace
