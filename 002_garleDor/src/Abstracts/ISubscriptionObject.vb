' Declares a list of string subscribers that can be added, removed, copied from another
' subscription object and checked for emptiness.
Namespace Abstracts
Public Interface ISubscriptionObject

    Sub Subscribe(s As String)

    Function UnSubscribe(s As String) As Boolean

    Sub SubscriptionsCopyFrom(m As SubscriptionObject)

    Function HasSubscribers() As Boolean

    Function HasNoSubscribers() As Boolean

    ReadOnly Property Subscribers As List(Of String)

End Interface
End Namespace
