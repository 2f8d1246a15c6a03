' Pairs untyped response Data with a ProviderDataResponseStatus, and both properties are
' read-write.
Namespace Provider

    Public Interface IProviderDataResponse

        Property Data As Object
        Property ResponseStatus As ProviderDataResponseStatus
    End Interface

End Namespace
