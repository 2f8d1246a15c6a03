Namespace Interfaces
    ''' <summary>
    ''' Return a phrase that reads on naturally from the addin name.
    ''' </summary>
    Public Interface ISupportExtendedVoiceMessage
        ''' <summary>
        ''' Voice message placed after the Addin Name,  
        ''' </summary>
        ''' <returns>Usually it is 'remains broken'</returns>
        Function GetExtendedVoiceMessage() As String
    End Interface
End Namespace
