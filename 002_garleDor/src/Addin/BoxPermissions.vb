' A serializable, sealed subclass of BoxInfoBase that adds no members.
Namespace Addin
<Serializable>
Public NotInheritable Class BoxPermissions
    Inherits BoxInfoBase
End Class
End Namespace
