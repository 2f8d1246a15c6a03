' Abstract serializable add-in base whose overridable GetData ignores its input and returns a new,
' empty DataMinerOutput.
Namespace Addin
<Serializable>
Public MustInherit Class DataMinerAddinBase
    Inherits AddinBase
    Implements IDataMinerAddinAddin

    Public Overridable Function GetData(e As DataMinerInput) As DataMinerOutput Implements IDataMinerAddinAddin.GetData
        Return New DataMinerOutput
    End Function
End Class
End Namespace
