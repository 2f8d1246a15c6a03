' Declares two export contracts: IExport lists DialogFilter entries and saves by a chosen index, a
' path and that filter list, while IExportMulitpleTypes inherits ISaveDialogFilter and saves by a
' path and a filter index.
Imports garleDor.Abstracts

Namespace Interfaces
    ''' <summary>
    ''' An interface to enable export functions
    ''' </summary>
    Public Interface IExport
        Function GetExportFilters() As List(Of DialogFilter)
        Function SaveExport(ByVal Index As Integer, Path As String, f As List(Of DialogFilter)) As Boolean

    End Interface

    Public Interface IExportMulitpleTypes
        Inherits ISaveDialogFilter
        Function SaveExportData(ByVal Path As String, ByVal FilterIndex As Integer) As Boolean

    End Interface
End Namespace
