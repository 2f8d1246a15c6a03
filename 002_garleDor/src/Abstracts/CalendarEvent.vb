' Models a ranked calendar event with a title, a link and a keyword list. It is validated through
' the base class's Errors and ApplyRules, and shown as bullish or bearish from the sign of Rank.
' Each constructor sets UseAsIndicator to True and creates an empty Keywords collection, and the
' XElement constructor then fills the object through Load. Only a Title change goes through
' NotifyChange, and OnSettingChanged fires only when NotifySettingChanged is called.
Imports System.Collections.ObjectModel
Imports System.Xml.Linq

Namespace Abstracts


    <Serializable>
    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
    <System.ComponentModel.Bindable(True)>
    Public NotInheritable Class CalendarEvent
        Inherits BaseAbstract

        Public Event OnSettingChanged()

        Friend IsUpdated As Boolean

        Public Sub New()

            MyBase.New()
            _UseAsIndicator = True
            _Keywords = New ObservableCollection(Of KeyWord)
        End Sub

        Public Sub New(ByVal t As String, ByVal eUrl As String)
            MyBase.New()
            _UseAsIndicator = True
            _Keywords = New ObservableCollection(Of KeyWord)
            _Title = t
            Me.URL = eUrl
        End Sub

        ''' <summary>
        ''' Defaults are set before Load runs, so any values Load reads from the element replace
        ''' them instead of being overwritten afterwards.
        ''' </summary>
        Public Sub New(ByVal e As XElement)
            MyBase.new()
            _UseAsIndicator = True
            _Keywords = New ObservableCollection(Of KeyWord)
            Me.Load(e)
        End Sub

        Public Sub NotifySettingChanged()
            RaiseEvent OnSettingChanged()
        End Sub

        Private _Title As String
        Public Property Title As String
            Get
                Return _Title
            End Get
            Set(value As String)
                _Title = value
                NotifyChange("Title")
            End Set
        End Property

        Private _UseAsIndicator As Boolean
        Public Property UseAsIndicator As Boolean
            Get
                Return _UseAsIndicator
            End Get
            Set(value As Boolean)
                _UseAsIndicator = value
            End Set
        End Property

        Private _URL As String
        Public Property URL As String
            Get
                Return _URL
            End Get
            Set(value As String)
                _URL = value
            End Set
        End Property

        Private _Rank As Decimal
        Public Property Rank As Decimal
            Get
                Return _Rank
            End Get
            Set(value As Decimal)
                _Rank = value
            End Set
        End Property

        Private _Keywords As ObservableCollection(Of KeyWord)
        Public Property Keywords As ObservableCollection(Of KeyWord)
            Get
                Return _Keywords
            End Get
            Set(value As ObservableCollection(Of KeyWord))
                _Keywords = value
            End Set
        End Property

        ''' <summary>
        ''' Clears earlier errors first so the result reflects only the rules run now; the event is
        ''' valid when ApplyRules added no errors.
        ''' </summary>
        Public Overrides Function IsValid() As Boolean
            Me.Errors.Clear()
            ApplyRules()
            Return Not Me.Errors.HasErrors

        End Function

        ''' <summary>
        ''' Drops the sign, so a Rank of -2.5 gives "2.5%"; the direction is reported by
        ''' BullishBearishTitle instead.
        ''' </summary>
        Public Function RankTitle() As String
            Return Math.Abs(Me.Rank) & "%"
        End Function

        ''' <summary>
        ''' Zero counts as bearish: Rank 0 gives "Bearish", matching the red colour from the two
        ''' methods below.
        ''' </summary>
        Public Function BullishBearishTitle() As String
            Return If(Rank <= 0, "Bearish", "Bullish")
        End Function

        Public Function GetIndicatorColorAsString() As String
            Return If(Rank <= 0, "Red", "Green")
        End Function

        Public Function GetIndicatorColor() As Windows.Media.Color
            Return If(Rank <= 0, Windows.Media.Colors.Red, Windows.Media.Colors.Green)
        End Function

        ''' <summary>
        ''' Whether the event may serve as a condition depends only on UseAsIndicator, which
        ''' defaults to True.
        ''' </summary>
        Friend Function CanUseAsCondition() As Boolean
            Return Me.UseAsIndicator
        End Function


        Friend RequiresRankUpdate As Boolean

    End Class
End Namespace
