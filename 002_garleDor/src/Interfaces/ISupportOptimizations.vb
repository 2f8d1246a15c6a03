Imports garleDor.Abstracts

Namespace Interfaces
    Public Interface ISupportOptimizations

        ''' <summary>
        ''' Used to optimized the explored parameters in this addin
        ''' </summary>
        ReadOnly Property Optimizations As Dictionary(Of String, OptimizationSetting)
        ''' <summary>
        ''' OptimizationExist checks one key; OptimizationsExist asks whether there are any at all.
        ''' </summary>
        Function OptimizationsExist() As Boolean
        Function OptimizationExist(ByVal key As String) As Boolean

    End Interface
End Namespace
