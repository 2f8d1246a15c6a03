Namespace Interfaces
    ''' <summary>
    ''' A subscriber to a SubscriptionObject, known by its ItemGUID.
    ''' </summary>
    Public Interface ISubscribe
        Property ItemGUID As String
    End Interface
End Namespace
