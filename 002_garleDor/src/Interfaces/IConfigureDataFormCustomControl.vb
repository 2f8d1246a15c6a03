' Configures a custom data-form control, given a reflected PropertyInfo and the control as an
' Object.
Imports System.Reflection

Namespace Interfaces
Public Interface IConfigureDataFormCustomControl
    Sub ConfigureDataFormCustomControl(ByVal p As PropertyInfo, ByVal CustomControl As Object)


End Interface

End Namespace
