Imports garleDor.Addin

Namespace Interfaces
    ''' <summary>
    ''' Interface to handle AddinModule not decorated via Attributes.Module
    ''' </summary>
    Public Interface IDirectModuleBehaviorForAddin

        Function IsModuleTarget() As Boolean

        ''' <summary>
        ''' There are two match tests: one against an InputBase, and one by key string alone.
        ''' </summary>
        Function IsModuleMatch(ByVal e As InputBase) As Boolean

        Function IsModuleMatchByKey(ByVal Key As String) As Boolean

        Property Key As String

    End Interface

End Namespace
