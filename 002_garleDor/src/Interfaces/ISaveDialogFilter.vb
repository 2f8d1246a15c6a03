Imports garleDor.Abstracts

Namespace Interfaces
    ''' <summary>
    ''' An interface to enable Save Dialog to work
    ''' </summary>
    Public Interface ISaveDialogFilter
        ''' <summary>
        ''' Save-side counterpart of IOpenDialogFilter; both return DialogFilter lists.
        ''' </summary>
        Function GetSaveDialogFilter() As List(Of DialogFilter)

    End Interface
End Namespace
