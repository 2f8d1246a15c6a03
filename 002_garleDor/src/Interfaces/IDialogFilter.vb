' Supplies a list of DialogFilter entries for an open dialog.
Imports garleDor.Abstracts

Namespace Interfaces
    Public Interface IDialogFilter
        Function GetOpenDialogFilter() As List(Of DialogFilter)

    End Interface
End Namespace
