' Adds nothing to AccountBase: it carries only account and broker identity, either empty or copied
' from an Account.
Namespace Abstracts
<SerializableAttribute()> _
  <ComponentModel.Bindable(False)>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
<System.Runtime.InteropServices.ComVisible(True)>
Public Class AccountPositionRequest
    Inherits AccountBase
    Sub New()

    End Sub
    Sub New(ByVal a As Account)
        MyBase.New(a)
    End Sub

End Class
End Namespace
