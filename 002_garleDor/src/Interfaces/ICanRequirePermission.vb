' Alert that can require permission: carries a request type and a permission state, with a
' HasPermission check and a ClearPermissions reset.
Imports garleDor.Security

Namespace Interfaces
Public Interface ICanRequirePermission
    Inherits IAlert

    Property PermissionRequestType As PermissionRequest.EnumRequestType
    Property PermissionState As PermissionRequest.EnumPermissionState

    Function HasPermission() As Boolean
    Sub ClearPermissions()


End Interface

End Namespace
