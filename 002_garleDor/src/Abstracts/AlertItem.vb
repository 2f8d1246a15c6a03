' Models a single alert: a set of market conditions plus settings for whether, how and how often
' to notify. It is saved and loaded as an XElement through the base class, with the conditions
' written under a "MarketConditions" child. Two status fields drive sending. Status is the visible
' one: its setter copies into StatusHidden and raises a change notice. The quiet methods change
' StatusHidden or the backing field alone, so the two can differ until SyncStatus reconciles them.
' CanSendAlert combines both statuses, the Enabled flag, the Delay interval since LastAlerted and
' whether any conditions exist.
Imports System
Imports System.ServiceModel
Imports System.Web
Imports System.IO.Packaging
Imports System.Xml
Imports System.Xml.Linq
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Windows.Forms

Imports System.Runtime.InteropServices
Imports dranovia.Extensions

Imports garleDor.Abstracts

Namespace Abstracts

<Serializable()> _
<ClassInterface(ClassInterfaceType.AutoDual), ComVisible(True)>
<System.ComponentModel.Bindable(True)>
    Public NotInheritable Class AlertItem
    Inherits BaseAbstract


    Public Enum EnumAlertStatus
        Live = 1
        Offline = 3
    End Enum

    Public Enum EnumAlertTarget
        None = 0
        Email = 1
        Sound = 2
    End Enum

    Public Enum EnumSounds
        Beep = 0
        Siren_Digital = 1
    End Enum

    Public Enum EnumAlertCompletionAction
        Offline = 1
        Online = 2
        Delete_It = 3
    End Enum

    ''' <summary>
    ''' Values are minutes and are added directly to LastAlerted in CanSendAlert; Every_Day is 60 *
    ''' 24 = 1440.
    ''' </summary>
    Public Enum EnumFrequency
        Every_Minute = 1
        Every_5_Minutes = 5
        Every_10_Minutes = 10
        Every_15_Minutes = 15
        Every_30_Minutes = 30
        Every_Hour = 60
        Every_2_Hours = 120
        Every_Day = 60 * 24
    End Enum

    ''' <summary>
    ''' Defaults to False, so CanSendAlert returns False until Enabled is set.
    ''' </summary>
    Private _Enabled As Boolean

    ''' <summary>
    ''' Raised only through NotifySettingChanged, separately from the per-property NotifyChange
    ''' calls.
    ''' </summary>
    Public Event OnSettingChanged()

    Private _IsOneTimeAlert As [Boolean]
    Public Property IsOneTimeAlert() As [Boolean]
        Get
            Return _IsOneTimeAlert
        End Get
        Set(value As [Boolean])
            _IsOneTimeAlert = value
        End Set
    End Property
    Public Sub NotifySettingChanged()
        RaiseEvent OnSettingChanged()
    End Sub


    Private _Title As String = "My New Alert"

    <Display(AutoGenerateField:=True)> _
    <Bindable(True)> _
    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            ' In VB, comparing a String to Nothing with = is also true for "", so both Nothing and
            ' empty titles fall back to the default title.
            If value = Nothing Then value = "My New Alert"
            _Title = value
            Me.NotifyChange("Title")
        End Set
    End Property

    ''' <summary>
    ''' Shadow status that the quiet methods change without a notification; a mismatch with Status
    ''' is what RequiresStatusUpdate detects.
    ''' </summary>
    Public StatusHidden As EnumAlertStatus = EnumAlertStatus.Live
    Private _Status As EnumAlertStatus = EnumAlertStatus.Live
    <Bindable(True)> _
    <Display(AutoGenerateField:=False)> _
    Public Property Status As EnumAlertStatus
        Get
            Return _Status
        End Get
        Set(value As EnumAlertStatus)
            ' Setting Status always overwrites StatusHidden, so any pending quiet change is
            ' discarded here.
            _Status = value
            StatusHidden = value
            Me.NotifyChange("Status")
        End Set
    End Property

        <Display(Description:="On \ Off switch for alert.")> _
    Public Property Enabled As [Boolean]
        Get
            Return _Enabled
        End Get
        Set(value As [Boolean])
            _Enabled = value
            Me.NotifyChange("Enabled")
        End Set
    End Property
    
    Private _Target As EnumAlertTarget = EnumAlertTarget.Email
    <Display(Name:="Notify by", Description:="Specifies the alert means of notification.")> _
    Public Property Target As EnumAlertTarget
        Get
            Return _Target
        End Get
        Set(value As EnumAlertTarget)
            _Target = value
        End Set
    End Property

    Private _Email As String
    Public Property Email As String
        Get
            Return _Email
        End Get
        Set(value As String)
            _Email = value
        End Set
    End Property

    Private _Sound As EnumSounds = EnumSounds.Beep
    Public Property Sound As EnumSounds
        Get
            Return _Sound
        End Get
        Set(value As EnumSounds)
            _Sound = value
        End Set
    End Property

    Private _TweetToo As Boolean = True
    <Display(Name:="Send to Twitter", Description:="Specifies the alert will also notify twitter.", AutoGenerateField:=False)> _
    Public Property TweetToo As Boolean
        Get
            Return _TweetToo
        End Get
        Set(value As Boolean)
            _TweetToo = value
        End Set
    End Property


    Private _CompletionAction As EnumAlertCompletionAction = EnumAlertCompletionAction.Offline
    <Display(Name:="After Alert Sent", Description:="Specifies the action to take after the alert is sent.")> _
    Public Property CompletionAction As EnumAlertCompletionAction
        Get
            Return _CompletionAction
        End Get
        Set(value As EnumAlertCompletionAction)
            _CompletionAction = value
        End Set
    End Property

    Private _Delay As EnumFrequency = EnumFrequency.Every_5_Minutes
    <Display(Description:="Specifies the time between alert notices when the alert set back online after sending a notification.")> _
    Public Property Delay As EnumFrequency
        Get
            Return _Delay
        End Get
        Set(value As EnumFrequency)
            _Delay = value
        End Set
    End Property

    ''' <summary>
    ''' Starts far in the past so a new alert passes the Delay check in CanSendAlert at once.
    ''' </summary>
    Private _LastAlerted As Date = Date.MinValue.AddYears(2)
    <Display(AutoGenerateField:=False)> _
    <Bindable(True)> _
    Public Property LastAlerted As Date
        Get
            Return _LastAlerted
        End Get
        Set(value As Date)
            _LastAlerted = value
        End Set
    End Property

    Private _Created As Date = Now
    <Display(AutoGenerateField:=False)> _
    <Bindable(True)> _
    Public Property Created As Date
        Get
            Return _Created
        End Get
        Set(value As Date)
            _Created = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to an empty instance so Save, Load and CanSendAlert can call it without a null
    ''' check; Load leaves it empty when the XML has no MarketConditions element.
    ''' </summary>
    Private _MarketConditions As MarketCondition = New MarketCondition
    <Display(AutoGenerateField:=False)> _
    Public Property MarketConditions As MarketCondition
        Get
            Return _MarketConditions
        End Get
        Set(value As MarketCondition)
            _MarketConditions = value
        End Set
    End Property

    Public Function GetFilename() As String
        Return "Alerts_" & Me.ItemGUID & ".xml"
    End Function

    Public Function RequiresStatusUpdate() As Boolean
        Return Not Me.Status = StatusHidden
    End Function

    Public Sub SyncStatus()
        ' Goes through the Status setter, so StatusHidden is rewritten with the same value and a
        ' "Status" notice is raised.
        If RequiresStatusUpdate() Then Me.Status = StatusHidden
    End Sub

    Private _EmailMessage As String
    <Display(AutoGenerateField:=False)> _
    <Bindable(False)> _
    Public Property EmailMessage As String
        Get
            Return _EmailMessage
        End Get
        Set(value As String)
            _EmailMessage = value
        End Set
    End Property


   

    Public Sub New()

    End Sub

    Public Sub New(e As XElement)
        Load(e)
    End Sub


    Public Overrides Function Save() As XElement
        Dim e As XElement = MyBase.Save
        ' An alert without conditions saves no MarketConditions child at all.
        If Me.MarketConditions.HasConditions Then
            Me.MarketConditions.SaveToByKey(e, "MarketConditions")
        End If
        Return e
    End Function

    Public Overrides Sub Load(e As XElement)
        MyBase.Load(e)
        ' Without the element, the empty MarketCondition from the field initializer stays in
        ' place.
        If Not e.Element("MarketConditions") Is Nothing Then
            Me.MarketConditions.LoadByKey(e, "MarketConditions")
        End If
    End Sub


    Public Shared Function IsOfflineAlertFilter(e As AlertItem) As Boolean
        Return e.Status = EnumAlertStatus.Offline
    End Function

    Public Function IsOffline() As Boolean
        Return Me.Status = EnumAlertStatus.Offline
    End Function

    Public Overrides Function IsValid() As Boolean
        ' Errors are cleared first so results of an earlier validation do not linger into this
        ' one.
        Me.Errors.Clear()
        Me.ApplyRules()
        Return Not Me.Errors.HasErrors
    End Function

        Public Shared Function IsLiveAlertFilter(e As AlertItem) As Boolean
            Return e.Status = EnumAlertStatus.Live
        End Function

        Public Sub TimeStampReset()
            ' Moves LastAlerted far enough back that the next CanSendAlert passes the delay check
            ' whatever Delay is.
            Me.LastAlerted = Date.MinValue.AddYears(1)
        End Sub

        Public Sub TimeStampLastUpdated()
            Me.LastAlerted = Now
        End Sub


        Function GetEmailMessage() As String
            ' Falls back to Title when EmailMessage is Nothing or empty, by the same VB string
            ' comparison used in Title.
            If Me.EmailMessage = Nothing Then
                Return Me.Title
            End If
            Return Me.EmailMessage
        End Function


    Function CanSendAlert() As Boolean
        ' Example: LastAlerted 10:00 with Delay Every_15_Minutes gives 10:15, so sending is
        ' allowed only after 10:15, and only while both Status and StatusHidden are Live.
        If Me.Status = EnumAlertStatus.Live AndAlso Me.LastAlerted.AddMinutes(Me.Delay) < Now AndAlso Me.StatusHidden = EnumAlertStatus.Live Then
            If Me.Enabled = True Then
                ' Even an enabled, live alert with its delay elapsed is not sent when it has no
                ' conditions.
                Return Me.MarketConditions.HasConditions
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' This is used to 'flag' items that wind up in the queue and get processed while stopped.
    ''' </summary>
    Public Sub SetAsProcessingQuietly()
        ' Writes the backing field to skip NotifyChange. Afterwards RequiresStatusUpdate is True
        ' and CanSendAlert is False until SyncStatus sets Status to Offline.
        Me._Status = EnumAlertStatus.Live
        Me.StatusHidden = EnumAlertStatus.Offline
    End Sub

    Public Sub TakeOfflineQuietly()
        ' Status keeps its value, but CanSendAlert already returns False because StatusHidden is
        ' no longer Live.
        Me.StatusHidden = EnumAlertStatus.Offline
    End Sub

    Public Sub TakeOffline()
        Me.Status = EnumAlertStatus.Offline
    End Sub

    Public Sub BringOnlineQuitely()
        ' Leaves Status Offline without a notice and StatusHidden Live, so CanSendAlert stays
        ' False until SyncStatus makes Status Live.
        Me._Status = EnumAlertStatus.Offline
        Me.StatusHidden = EnumAlertStatus.Live
    End Sub

    Public Sub BringOnline()
        Me.Status = EnumAlertStatus.Live
    End Sub

    Public Sub MoveBackOnline()
        Me.BringOnline()
        ' Resetting the time stamp makes the alert eligible immediately instead of waiting out
        ' Delay.
        Me.TimeStampReset()
    End Sub

    Public Sub TimeStampCreated()
        Me.Created = Now
    End Sub
End Class

End Namespace
