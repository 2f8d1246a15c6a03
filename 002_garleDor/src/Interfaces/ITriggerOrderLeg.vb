Namespace Interfaces
    ' A trigger implements the ones of these whose order legs it triggers (TriggerBase.Triggers).

    Public Interface ITriggerEntryOrderLeg
    End Interface

    Public Interface ITriggerStopLossOrderLeg
    End Interface

    Public Interface ITriggerTargetOrderLeg
    End Interface
End Namespace
