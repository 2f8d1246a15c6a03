' Declares what a trading application must provide to manage a brain identified by a signal input:
' test whether it exists, delete it, read its status, and create, train or query it with a signal
' object.
Imports garleDor.AIRS.Trading.Addin

Namespace AIRS.Interfaces
Public Interface IAIRSTradingApplicationInterface

    Function BrainExist(e As AIRS_SignalInputBase) As Boolean

    Function DeleteBrain(e As AIRS_SignalInputBase) As Boolean

    Function GetBrainStatus(e As AIRS_SignalInputBase) As AIRS_BrainStatus

    Function CreateBrain(o As AIRS_SignalBase, e As AIRS_SignalInputBase) As AIRS_BrainStatus

    Function GetBrainAnswer(o As AIRS_SignalBase, e As AIRS_SignalInputBase) As AIRS_BrainAnswers

    Function TrainBrain(o As AIRS_SignalBase, e As AIRS_SignalInputBase) As AIRS_BrainStatus

End Interface
End Namespace
