' Describes how a notification add-in emits a message: the route, message text, sound, address and
' logging key, plus throttling rules. CanProcessNotification applies Frequency,
' Times_To_Emit_Message and Frequency_In_Minutes against a count and a last-emission time kept in
' Session. It must therefore be called on the same input instance across bars for the limits to
' hold. GetDataFormDisplayRules tells the settings form which fields to show for the chosen route.
Imports garleDor.Attributes
Imports System.ComponentModel.DataAnnotations
Imports garleDor.Rules
Imports garleDor.Interfaces

Namespace Addin
<Serializable()> _
Public MustInherit Class NotificationBase
    Inherits AddinBase
    Implements INotificationAddin

    ' Abstract class to be inherited from
    Public Overridable Function GetData(e As NotificationInput) As NotificationOutput Implements INotificationAddin.GetData
        Return New NotificationOutput
    End Function
End Class

<Serializable(), _
System.Runtime.InteropServices.ComVisible(True), _
   System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class NotificationInput
    Inherits InputSignalIndicatorBaseSuper
    Implements IGenerateDataFormDisplayRules

    Enum EnumNotificationRoute
        Voice_Message
        Email
        Event_Log
        System_Sound
        Trading_Report
    End Enum
    <FormDisplayTrigger()> _
    Property Route As EnumNotificationRoute

    Property Ignore_During_Backtest As Boolean

    ''' <summary>
    ''' Notification message determines the manner in which notification messages are emitted. If there are no successive conditions to deny notification, then the notification message will transmit a message each time the condition is true.
    ''' </summary>
    ''' <remarks></remarks>
    Enum EnumNotificationFrequency
        Always
        Intervals
        Never
    End Enum
    Property Frequency As EnumNotificationFrequency = EnumNotificationFrequency.Intervals

    <Display(Description:="Zero denotes infinite notifications will be emitted.")> _
   Property Times_To_Emit_Message As Integer
        Set(value As Integer)
            ' Negative counts are stored as zero, which CanProcessNotification treats as no limit.
            If value < 0 Then value = 0
            _Times_To_Emit_Message = value
        End Set
        Get
            Return _Times_To_Emit_Message
        End Get
    End Property
    <Display(Description:="Zero denotes immediate notification")> _
   Property Frequency_In_Minutes As Decimal
        Set(value As Decimal)
            ' Negative intervals become zero, so any time later than the last emission passes the
            ' interval test.
            If value < 0 Then value = 0
            _Frequency_In_Minutes = value
        End Set
        Get
            Return _Frequency_In_Minutes
        End Get
    End Property

    Property Message As String

    Enum EnumSystemSounds
        Asterisk
        Beep
        Exclamation
        Hand
        Question
    End Enum
    Property System_Sound As EnumSystemSounds

    Property Email_To_Address As String

    Property Log_Uniquely As Boolean
    Property Unique_Key As String
    Friend Function GetUniqueKey() As String
        If Me.Log_Uniquely Then
            ' With no key set, a new GUID is returned on every call, so each log entry gets a
            ' different key; without Log_Uniquely the result is an empty string.
            Return If(Me.Unique_Key = Nothing, Guid.NewGuid.ToString, Me.Unique_Key)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Uses internals to session objects to determine whether the notification should be processed.
    ''' </summary>
    ''' <returns>Returns true when the conditions match notification frequency and counters.</returns>
    ''' <remarks></remarks>
    Function CanProcessNotification(CurrentTime As Date) As Boolean
        Dim MaxTimesToRun As Integer

        Select Case Frequency
            Case EnumNotificationFrequency.Intervals
                MaxTimesToRun = Times_To_Emit_Message
            Case EnumNotificationFrequency.Never
                Return False
            Case EnumNotificationFrequency.Always
                Return True
        End Select

        ' The current time is passed as Session's fallback value, so on the first call the stored
        ' time and the current time match and the equality test below lets the first message
        ' through.
        Dim LastDateTimeProcessedLng = Session("LastProcessed", CurrentTime.Ticks)
        Dim LastDateTimeProcessed = New Date(LastDateTimeProcessedLng)
        Dim TimesProcessed As Integer = Session("TimesProcessed", 0)

        ' Zero means unlimited. With Times_To_Emit_Message 3 and Frequency_In_Minutes 5, calls at
        ' 10:00, 10:06 and 10:12 pass and raise the count to 3. A call at 10:03 fails because 3
        ' minutes is not more than 5, and every call after the third fails.
        If TimesProcessed < MaxTimesToRun OrElse MaxTimesToRun = 0 Then
            ' Process only once per bar
            If MaxTimesToRun = 1 Then
                Session("TimesProcessed") = TimesProcessed + 1
                Return True
            End If

            ' Time from last occurance?
            ' Is the same bar as last allowed None on the first run (when no message has been issued yet)
            If LastDateTimeProcessed = CurrentTime OrElse CurrentTime.Subtract(LastDateTimeProcessed).TotalMinutes > Frequency_In_Minutes Then
                Session("LastProcessed") = CurrentTime.Ticks
                Session("TimesProcessed") = TimesProcessed + 1
                Return True
            End If
        End If

        Return False
    End Function

    Public Function GetDataFormDisplayRules(ByVal PropertyName As String) As garleDor.Rules.DataFormDisplayRule Implements Interfaces.IGenerateDataFormDisplayRules.GetDataFormDisplayRules
        Dim R As New garleDor.Rules.DataFormDisplayRule
        Dim Options As New List(Of String)({"Log_Uniquely", "Unique_Key"})

        ' PropertyName is not read, so the rule depends only on Route: only Event_Log shows the
        ' logging-key fields, and every other route hides them.
        Select Case Route
            Case EnumNotificationRoute.Event_Log
                R.ShowProperties.AddRange(Options)
            Case EnumNotificationRoute.System_Sound
                R.HideProperties.AddRange(Options)
            Case Else
                R.HideProperties.AddRange(Options)
        End Select

        ' Email_To_Address is toggled on only for Email, Message for every route except
        ' System_Sound and Trading_Report, and System_Sound only for its own route.
        R.AddToogleType("Email_To_Address", Route = EnumNotificationRoute.Email AndAlso Route <> EnumNotificationRoute.Trading_Report)
        R.AddToogleType("Message", Route <> EnumNotificationRoute.System_Sound AndAlso Route <> EnumNotificationRoute.Trading_Report)
        R.AddToogleType("System_Sound", Route = EnumNotificationRoute.System_Sound)

        Return R
    End Function

    Private _Times_To_Emit_Message As Integer
    Private _Frequency_In_Minutes As Decimal
End Class

End Namespace
