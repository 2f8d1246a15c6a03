' Callback contract notified as PropertyInfoShell extensions are added or removed.
Namespace Interfaces
Public Interface IHandlePropertyExtensionMapRequestNoftication
    Sub OnPropertyExtensionAdd(p As Data.PropertyInfoShell)
    Sub OnPropertyExtensionRemove(p As Data.PropertyInfoShell)
End Interface
End Namespace
