' A model's final value comes from its processor, which by default averages GetFinalValue over the
' inputs; overriding Compute replaces that rule.
Namespace Abstracts
    Public Class FinanceModel
        Public Inputs As New List(Of FinanceModelInput)
        Public Processor As New FinanceModelProcessor

        Function GetFinalValue() As Decimal
            Return Processor.Compute(Me)
        End Function
    End Class

    Public Class FinanceModelProcessor
        Public Overridable Function Compute(e As FinanceModel) As Decimal
            Return e.Inputs.Average(Function(m) m.GetFinalValue)
        End Function
    End Class

End Namespace
