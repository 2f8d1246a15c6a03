' Declares a training result type that has no members.
Namespace AIRS.Trading.Addin
Public Class AIRS_TrainingResult

End Class
End Namespace
