Imports garleDor.Abstracts
Imports garleDor.Addin
Imports garleDor.Attributes

Namespace Interfaces
    ''' <summary>
    ''' Takes the attribute as well as the class info, because dynamic addins of one type carry
    ''' different names.
    ''' </summary>
    Public Interface IDataFormDisplayImagePerProperty
        ''' <summary>
        ''' place a group of images next to properties of the addin
        ''' </summary>
        ''' <param name="e">An instance of the special input</param>
        ''' <param name="a">An instance of the addin name in the case of dynamic addin these name vary from one to the next</param>
        ''' <returns>several instances of imagedisplay details each with specific images for each addin will contain multiple images, one per DataForm property</returns>
        Function GetImageDisplayDetailsPerProperty(ByVal e As DataFormImagePerPropertyAttribute, ByVal a As AddinClassInfo) As ImageDisplayDetails
    End Interface
End Namespace
