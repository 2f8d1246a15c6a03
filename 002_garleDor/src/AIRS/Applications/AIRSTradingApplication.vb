Imports System.Runtime.InteropServices
Imports garleDor.AIRS.Interfaces
Imports garleDor.AIRS.Trading.Addin

Namespace AIRS.Applications

''' <summary>
''' Facade of the host's AIRS trading application (neural brains of signals): every call is forwarded to Master.Applications.AIRS.
''' </summary>
<Serializable> _
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class AIRSTradingApplication
    Inherits garleDor.Addin.AddInBaseApplication
    Implements IAIRSTradingApplicationInterface

    ''' <summary>
    ''' Passes every brain request through unchanged to the host's AIRS application and returns the
    ''' host's answer; apart from CurrentOwnerItemGUID, nothing is stored here. TradingInterface
    ''' recasts Master.Applications.AIRS on every call, so a master swapped in by ConnectService is
    ''' used at once, and any call made while Master is Nothing fails.
    ''' </summary>
    Public Sub New(ByVal m As Object)
        MyBase.New(m)
    End Sub

    ''' <summary>
    ''' No member of this class reads it, and unlike the data application's property of the same
    ''' name it starts as Nothing.
    ''' </summary>
    Public Property CurrentOwnerItemGUID As String

    ''' <summary>
    ''' A host AIRS application that does not implement IAIRSTradingApplicationInterface makes this
    ''' cast throw InvalidCastException at the first brain call, not at construction.
    ''' </summary>
    Private Function TradingInterface() As IAIRSTradingApplicationInterface
        Return CType(Master.Applications.AIRS, IAIRSTradingApplicationInterface)
    End Function

    Public Function BrainExist(e As AIRS_SignalInputBase) As Boolean Implements IAIRSTradingApplicationInterface.BrainExist
        Return TradingInterface.BrainExist(e)
    End Function

    Public Function DeleteBrain(e As AIRS_SignalInputBase) As Boolean Implements IAIRSTradingApplicationInterface.DeleteBrain
        Return TradingInterface.DeleteBrain(e)
    End Function

    Public Function GetBrainStatus(e As AIRS_SignalInputBase) As AIRS_BrainStatus Implements IAIRSTradingApplicationInterface.GetBrainStatus
        Return TradingInterface.GetBrainStatus(e)
    End Function

    Public Function CreateBrain(o As AIRS_SignalBase, e As AIRS_SignalInputBase) As AIRS_BrainStatus Implements IAIRSTradingApplicationInterface.CreateBrain
        Return TradingInterface.CreateBrain(o, e)
    End Function

    Public Function GetBrainAnswer(o As AIRS_SignalBase, e As AIRS_SignalInputBase) As AIRS_BrainAnswers Implements IAIRSTradingApplicationInterface.GetBrainAnswer
        Return TradingInterface.GetBrainAnswer(o, e)
    End Function

    Public Function TrainBrain(o As AIRS_SignalBase, e As AIRS_SignalInputBase) As AIRS_BrainStatus Implements IAIRSTradingApplicationInterface.TrainBrain
        Return TradingInterface.TrainBrain(o, e)
    End Function

End Class
End Namespace
