Namespace Provider
    ''' <summary>
    ''' Support a fixed disclaimer message
    ''' </summary>
    Public Interface ISupportFixedDisclaimerMessage
        ''' <summary>
        ''' Returns a disclaimer text that is fixed for the provider.
        ''' </summary>
        Function GetFixedDisclaimerMessage() As String
    End Interface
End Namespace
