Imports garleDor.Addin

Namespace Interfaces
    Public Interface IGenerateMulitpleAddins

        ''' <summary>
        ''' Need to set Key
        ''' </summary>
        ''' <param name="OriginalDynamicAddin"></param>
        Sub InitiateAddinInfo(OriginalDynamicAddin As AddinClassInfo)
        ''' <summary>
        ''' Returns one AddinClassInfo for each generated addin.
        ''' </summary>
        Function GetDynamicAddinList() As List(Of AddinClassInfo)
    End Interface
End Namespace
