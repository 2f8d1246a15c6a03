' Defines the base for trigger add-ins, together with their input and output. GetData turns a
' TriggerInput, which carries a bar interval and a time span, into a TriggerOutput whose
' PriceConditionMet flag gives the result. Triggers tells the caller which order legs the trigger
' applies to. That is decided by which of the leg marker interfaces the subclass implements.
Imports System.Runtime.InteropServices
Imports System.Windows

Namespace Addin
''' <summary>
''' Trigger-Technical Study
''' ''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public MustInherit Class TriggerBase
    Inherits AddinBase

    ''' <summary>
    ''' The default output leaves PriceConditionMet False, so the condition is never met unless this
    ''' is overridden.
    ''' </summary>
    Public Overridable Function GetData(ByVal e As TriggerInput) As TriggerOutput
        Return New TriggerOutput
    End Function


    ''' <summary>
    ''' Tells the Client which OrderLegs should be triggerbles
    ''' This sollution was chosen to avoid having to compromize ssues of unknown channels or other maleable issues.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function Triggers(ByVal e As EnumOrderLegType) As Boolean

        ' A trigger that implements none of the leg interfaces applies to every leg. Once it
        ' implements any of them, only those legs match. For example, implementing only
        ' ITriggerEntryOrderLeg gives True for Entry and False for StopLoss and Target.
        If TypeOf Me Is Interfaces.ITriggerEntryOrderLeg OrElse _
            TypeOf Me Is Interfaces.ITriggerStopLossOrderLeg OrElse _
            TypeOf Me Is Interfaces.ITriggerTargetOrderLeg Then
            Select Case e
                Case EnumOrderLegType.Entry
                    Return TypeOf Me Is Interfaces.ITriggerEntryOrderLeg
                Case EnumOrderLegType.StopLoss
                    Return TypeOf Me Is Interfaces.ITriggerStopLossOrderLeg
                Case EnumOrderLegType.Target
                    Return TypeOf Me Is Interfaces.ITriggerTargetOrderLeg
            End Select
            ' This is reached only for a value outside the three named legs, which is then treated
            ' as triggered.
            Return True
        Else
            Return True
        End If
    End Function
    Public Enum EnumOrderLegType
        Entry = 0
        Target = 1
        StopLoss = 2
    End Enum


End Class

<Serializable()> _
Public Class TriggerOutput
    Inherits OutputBase

    Property PriceConditionMet As Boolean

End Class

<Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class TriggerInput
    Inherits InputBase
    Implements Interfaces.IInputInterval
    Implements Interfaces.IInputTimeSpan

    ''' <summary>
    ''' Defaults to five-minute bars; the time span below defaults to intraday.
    ''' </summary>
    <Attributes.HidesAtChartConfiguration()> _
    Public Overridable Property Interval As Data.HistQuoteDataBaseRequest.EnumBarInterval = Data.HistQuoteDataBaseRequest.EnumBarInterval._5_Minute Implements Interfaces.IInputInterval.Interval
    <Attributes.OptimizationDenied()> _
   <Attributes.HidesAtChartConfiguration()> _
    Public Overridable Property Time_Span As Data.HistQuoteDataBaseRequest.EnumBarTimeSpan = Data.HistQuoteDataBaseRequest.EnumBarTimeSpan.__Intraday Implements Interfaces.IInputTimeSpan.Time_Span

End Class
End Namespace
