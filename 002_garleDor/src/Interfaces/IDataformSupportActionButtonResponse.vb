' A single callback that receives the property name tied to an action button.
Namespace Interfaces
    Public Interface IDataformSupportActionButtonResponse
        Sub ProcessActionButton(ByVal PropertyName As String)
    End Interface
End Namespace
