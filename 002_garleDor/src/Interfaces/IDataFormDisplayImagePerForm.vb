Imports garleDor.Abstracts
Imports garleDor.Addin

Namespace Interfaces
    ''' <summary>
    ''' One ImageDisplayDetails serves the whole form, unlike the per-property interface.
    ''' </summary>
    Public Interface IDataFormDisplayImagePerForm

        ''' <param name="a">An instance of the addin name in the case of dynamic addin these name vary from one to the next</param>
        ''' <returns>An ImageDisplayDetail of one image will persists for the entire DataForm</returns>
        Function GetImageDisplayDetailsPerForm(ByVal a As AddinClassInfo) As ImageDisplayDetails
    End Interface
End Namespace
