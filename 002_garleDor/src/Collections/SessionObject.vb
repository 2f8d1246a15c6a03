' A serializable SessionGeneric closed over Object, adding no members.
Namespace Collections
<Serializable()>
Public Class SessionObject : Inherits SessionGeneric(Of Object)

End Class
End Namespace
