Imports garleDor.Abstracts

Namespace Interfaces
    ''' <summary>
    ''' An interface to enable Open dialogs to work
    ''' </summary>
    Public Interface IOpenDialogFilter

        ''' <summary>
        ''' Same signature as IDialogFilter.GetOpenDialogFilter.
        ''' </summary>
        Function GetOpenDialogFilter() As List(Of DialogFilter)

    End Interface
End Namespace
