' Holds a comparison operator with two Double operands for an add-in input.
Imports garleDor.Abstracts

Namespace Interfaces
Public Interface IAddinInputComparesValuesWithOperator
    Property [Operator] As CommonShared.EnumOperatorTypes
    Property Value_1 As Double
    Property Value_2 As Double

End Interface

End Namespace
