' Gives box add-ins a default GetData that ignores its input and returns a new BoxOutput, which
' subclasses may override.
Namespace Addin
<Serializable>
Public MustInherit Class BoxAddinBase
    Inherits AddinBase
    Implements IBoxAddin

    Public Overridable Function GetData(e As BoxInput) As BoxOutput Implements IBoxAddin.GetData
        Return New BoxOutput
    End Function

End Class
End Namespace
