' Returns a DataFormDisplayRule for the named property.
Imports garleDor.Rules

Namespace Interfaces
    Public Interface IGenerateDataFormDisplayRules
        Function GetDataFormDisplayRules(ByVal PropertyName As String) As DataFormDisplayRule
    End Interface
End Namespace
