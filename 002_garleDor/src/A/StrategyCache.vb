' Holds one process-wide shared dictionary of market conditions by string key, with a
' key-existence check.
Imports garleDor
Imports System.Linq
Imports garleDor.Abstracts
Namespace Global.A
Friend Class StrategyCache

  Friend Shared Strategies As New Dictionary(Of String, MarketCondition)
  Public Shared Function Exist(ByVal Key As String) As Boolean
    Return Strategies.Any(Function(s) s.Key = Key)
  End Function
End Class


End Namespace
