' Notification callbacks that receive the PropertyInfoShell of a property extension when it is
' added or removed.
Imports garleDor.Data

Namespace Interfaces
    Public Interface IHandlePropertyExtensionMapRequestNotification
        Sub OnPropertyExtensionAdd(p As PropertyInfoShell)
        Sub OnPropertyExtensionRemove(p As PropertyInfoShell)
    End Interface
End Namespace
