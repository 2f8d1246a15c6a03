Imports garleDor.Abstracts.MathAbstract


Namespace Interfaces

    ''' <summary>
    ''' Supports registration of addin as a param financial model pseudo function
    ''' </summary>
    Public Interface IFinancialModelRegistrant
        ''' <summary>
        ''' Builds a FinancialModel from the given FinancialModelSolutionInput.
        ''' </summary>
        Function GetFinancialModel(ByVal e As Addin.FinancialModelSolutionInput) As Addin.FinancialModel
    End Interface

End Namespace
