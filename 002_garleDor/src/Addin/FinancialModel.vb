Imports System.Windows

Namespace Addin
    ''' <summary>
    ''' Financial Model Solution Registrant into garleDor
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public MustInherit Class FinancialModelSolutionRegistrant
        Inherits AddinBase
        Implements garleDor.Interfaces.IFinancialModelRegistrant
#Region "IFinancialModelRegistrant"
        ''' <summary>
        ''' Gets the data.
        ''' </summary>
        ''' <param name="e">The <see cref="FinancialModelSolutionInput"/> instance containing the event data.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Function GetData(e As FinancialModelSolutionInput) As FinancialModelSolutionOutput
            ' The base returns an empty output rather than Nothing, so a registrant that does not
            ' override this still hands callers an object to read.
            Return New FinancialModelSolutionOutput
        End Function
        ''' <summary>
        ''' Returns Nothing unless a subclass overrides it, so callers must handle a missing model.
        ''' </summary>
        Public Overridable Function GetFinancialModel(e As FinancialModelSolutionInput) As FinancialModel Implements Interfaces.IFinancialModelRegistrant.GetFinancialModel
            Return Nothing
        End Function
#End Region
    End Class
    ''' <summary>
    ''' Financial Model Solution
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public MustInherit Class FinancialModelSolution
        Inherits AddinBase
        ''' <summary>
        ''' Gets the data.
        ''' </summary>
        ''' <param name="e">The <see cref="FinancialModelSolutionInput"/> instance containing the event data.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Function GetData(e As FinancialModelSolutionInput) As FinancialModelSolutionOutput
            ' Same empty default as the registrant's GetData; override it to supply real results.
            Return New FinancialModelSolutionOutput
        End Function
    End Class
    ''' <summary>
    ''' Financial Model
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public MustInherit Class FinancialModel
        Inherits AddinBase
        Implements garleDor.Interfaces.IFinancialModel
#Region "IFinancialModel"

#End Region
    End Class
End Namespace
