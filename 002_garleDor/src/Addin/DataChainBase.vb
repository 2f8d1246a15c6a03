' Abstract serializable base that gives every derived data chain a Title.
Imports garleDor.Abstracts
Namespace Addin
<Serializable()>
Public MustInherit Class DataChainBase
    Property Title As String

End Class

End Namespace
