Namespace Abstracts
''' <summary>
''' A node in a tree of strategy conditions. Each node holds one comparison: an operator, Value1 and
''' Value2, and an Attribute whose meaning depends on ConditionType. Nodes hold their children in
''' Items and a back-reference in Parent. The GetConditionStatus overloads evaluate a single node.
''' CanProcessType and the final-rule methods decide how sibling results combine. Load and Save
''' persist the whole subtree as XML. Strategy-link nodes pull their children from a strategy file
''' through the shared StrategyCache.
''' </summary>
<Serializable()>
<System.Runtime.InteropServices.ComVisible(True)>
<System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public NotInheritable Class MarketCondition
    Inherits BaseAbstract
    Implements IDisposable
    Implements Interfaces.ISaveDialogFilter
    Implements Interfaces.IOpenDialogFilter

    ''' <summary>
    ''' Backing field for News, which creates it lazily; Load fills it from the News section and
    ''' Save writes it only for News conditions.
    ''' </summary>
    Private _News As NewsSource
    ''' <summary>
    ''' Backing field for ScriptCode, created lazily by its getter, so a node without script code
    ''' still has an empty ScriptBase to query with HasCode.
    ''' </summary>
    Private _ScriptCode As Scripting.ScriptBase

    ''' <summary>
    ''' Builds the node and its whole subtree from XML; Load clears any existing children first,
    ''' then recurses by constructing a new MarketCondition for each child element.
    ''' </summary>
    Public Sub New(ByVal e As XElement)
        Load(e)
    End Sub

    Public Sub New()
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Raised by the parameterless NotifyChange override, which setters such as IsEnabled,
    ''' IsExpanded, ConditionGroup and ConditionType call.
    ''' </summary>
    Public Event OnPropertyChange()
    Public Event OnStrategyLinkChanged()
    Private _AddinSolution As Object

    Public Property AddinSolution() As Object
        Get
            Return _AddinSolution
        End Get
        Set(ByVal value As Object)
            _AddinSolution = value
        End Set
    End Property

    ''' <summary>
    ''' Used as the percentage shown in the auto title of Percentage_Valid nodes, e.g. 60 gives "60%
    ''' of children strategies are valid".
    ''' </summary>
    Private _Probability As Integer
    Public Property Probability() As Integer
        Get
            Return _Probability
        End Get
        Set(ByVal value As Integer)
            _Probability = value
        End Set
    End Property

    Private _ParentConditionType As EnumConditionTypes
    Public Property ParentConditionType As EnumConditionTypes
        Get
            Return _ParentConditionType
        End Get
        Set(ByVal value As EnumConditionTypes)
            _ParentConditionType = value
        End Set
    End Property

    Private _StrategyLinkLocation As String
    Public Property StrategyLinkLocation As String
        Get
            Return _StrategyLinkLocation
        End Get
        Set(ByVal value As String)
            _StrategyLinkLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to construction time; LoadStrategyLink compares it with the cache entry's or file's
    ''' timestamp to decide whether the linked strategy must be reloaded.
    ''' </summary>
    Private _StrategyLinkModified As Date = Now
    Public Property StrategyLinkModified As Date
        Get
            Return _StrategyLinkModified
        End Get
        Set(ByVal value As Date)
            _StrategyLinkModified = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True; the shown code of this class stores it but does not read it.
    ''' </summary>
    Private _StrategyLinkAutoSync As Boolean = True
    Public Property StrategyLinkAutoSync As Boolean
        Get
            Return _StrategyLinkAutoSync
        End Get
        Set(ByVal value As Boolean)
            _StrategyLinkAutoSync = value
        End Set
    End Property

    ''' <summary>
    ''' When set, GetAutoTitle appends "&lt; Auto Saved &gt;" and RequiresAutoPublishing counts this
    ''' link as needing to be written back.
    ''' </summary>
    Private _StrategyLinkPublishOnExit As Boolean
    Public Property StrategyLinkPublishOnExit As Boolean
        Get
            Return _StrategyLinkPublishOnExit
        End Get
        Set(ByVal value As Boolean)
            _StrategyLinkPublishOnExit = value
        End Set
    End Property

    Private _LastProcessed As Date = Date.MinValue
    Public Property LastProcessed() As Date
        Get
            Return _LastProcessed
        End Get
        Set(ByVal value As Date)
            _LastProcessed = value

        End Set
    End Property
#End Region

    ''' <summary>
    ''' The four task operators are not ordinary boolean combinators; CanProcessType routes them to
    ''' CanProcessTaskType, which judges them against the whole sibling state list.
    ''' </summary>
    Public Shared Function IsTaskType(ByVal e As CommonShared.EnumBooleanOperatorTypes) As Boolean
        Return e = CommonShared.EnumBooleanOperatorTypes.First_Task OrElse
            e = CommonShared.EnumBooleanOperatorTypes.Last_Task OrElse
            e = CommonShared.EnumBooleanOperatorTypes.Last_Task_If_All_Passed OrElse
            e = CommonShared.EnumBooleanOperatorTypes.Last_Task_If_Any_Passed
    End Function

    ''' <summary>
    ''' Ranks operators from First_Task (0) to And_Also (5); any other operator, including the other
    ''' task types, returns its own enum integer, so its place in the ordering depends on the enum
    ''' numbering in CommonShared.
    ''' </summary>
    Public ReadOnly Property Priority() As Integer
        Get
            Select Case BooleanOperator
                Case CommonShared.EnumBooleanOperatorTypes.First_Task : Return 0
                Case CommonShared.EnumBooleanOperatorTypes.Not : Return 1
                Case CommonShared.EnumBooleanOperatorTypes.Or_Else : Return 2
                Case CommonShared.EnumBooleanOperatorTypes.Or : Return 3
                Case CommonShared.EnumBooleanOperatorTypes.And : Return 4
                Case CommonShared.EnumBooleanOperatorTypes.And_Also : Return 5
                Case Else : Return CInt(BooleanOperator)
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Records the time of the latest evaluation; nothing here reads LastProcessed.
    ''' </summary>
    Public Sub StampLastProcessed()
        LastProcessed = Now
    End Sub


    ''' <summary>
    ''' Captures the old GUID before the base class issues a new one, so the handler receives the
    ''' old and new pair. Any exception from the handler is swallowed so the renumbering still
    ''' reaches every child. Children receive the same handler recursively.
    ''' </summary>
    Public Overloads Sub ReIssueGUID(ByVal hndler As Interfaces.IHandleGUIDReissueEvents)
        Dim sOld As String = ItemGUID
        MyBase.ReIssueGUID()
        Try
            hndler.HandleGUIDReissue(sOld, ItemGUID)
        Catch
        End Try
        For Each item In Items
            item.ReIssueGUID(hndler)
        Next
    End Sub

    ''' <summary>
    ''' Plain variant with no handler: regenerates this node's GUID and then each descendant's
    ''' through the recursive call.
    ''' </summary>
    Public Overrides Sub ReIssueGUID()
        MyBase.ReIssueGUID()
        For Each item In Items
            item.ReIssueGUID()
        Next
    End Sub

    ''' <summary>
    ''' Checks this node's own flag first and only falls back to the base class's deeper check when
    ''' this node is clean.
    ''' </summary>
    Public Overrides Function IsAnyDirty() As Boolean
        If IsDirty Then Return True
        Return MyBase.IsAnyDirty
    End Function

    ''' <summary>
    ''' Stored and exposed only; no shown method reads GroupType.
    ''' </summary>
    Private _GroupType As EnumGroupType
    Public Property GroupType() As EnumGroupType
        Get
            Return _GroupType
        End Get
        Set(ByVal value As EnumGroupType)
            _GroupType = value
        End Set
    End Property

    ''' <summary>
    ''' Creation time, also the zero point that CompareTimeTest uses for Life_Span_In conditions, so
    ''' changing it shifts when such a condition starts to pass.
    ''' </summary>
    Private _Created As Date = Now
    Public Property Created() As Date
        Get
            Return _Created
        End Get
        Set(ByVal value As Date)
            _Created = value
        End Set
    End Property
#Region "TimeStamp"
    ''' <summary>
    ''' Gives the whole subtree the same Created value t, so every Life_Span_In condition below
    ''' starts counting from one common moment.
    ''' </summary>
    Public Sub TimeStamp(ByVal t As Date)
        Created = t
        For Each item In Items
            item.TimeStamp(t)
        Next
    End Sub

    Public Sub TimeStamp()
        TimeStamp(Now())
    End Sub
#End Region

    ''' <summary>
    ''' Only for linked nodes, and only for values above zero; zero or negative values are left
    ''' alone. Values are strings converted implicitly. The old value cancels out algebraically, so
    ''' each positive value becomes newprice + Offset: Value1 100 with newprice 105 and Offset 2
    ''' gives 100 + (105 − (100 − 2)) = 107.
    ''' </summary>
    Public Sub ApplyLinkOffset(ByVal newprice As Decimal, ByVal Offset As Decimal)
        If IsLinked Then
            If Value1 > 0 Then
                Value1 = Value1 + (CDbl(newprice) - (Value1 - CDbl(Offset)))
            End If
            If Value2 > 0 Then
                Value2 = Value2 + (CDbl(newprice) - (Value2 - CDbl(Offset)))
            End If
        End If


    End Sub


    ''' <summary>
    ''' Maps a trigger type by the words in its lower-cased name. Names containing "equal" are
    ''' tested first, so a greater-or-equal name is not taken as plain Greater_Than. A name with
    ''' "equal" but neither "greater" nor "less" falls through to Equals, as does a name with none
    ''' of the words.
    ''' </summary>
    Public Shared Function Convert(ByVal t As OrderBase.EnumTriggerType) As CommonShared.EnumOperatorTypes
        Dim sBuffer As String = t.ToString.ToLower
        If sBuffer.Contains("equal") Then
            If sBuffer.Contains("greater") Then Return CommonShared.EnumOperatorTypes.Greater_Than_or_Equal
            If sBuffer.Contains("less") Then Return CommonShared.EnumOperatorTypes.Less_Than_or_Equal
        ElseIf sBuffer.Contains("greater") Then
            Return CommonShared.EnumOperatorTypes.Greater_Than
        ElseIf sBuffer.Contains("less") Then
            Return CommonShared.EnumOperatorTypes.Less_Than
        End If
        Return CommonShared.EnumOperatorTypes.Equals
    End Function

    ''' <summary>
    ''' state holds (operator, passed) pairs for siblings already evaluated. A passed Not blocks
    ''' every non-task operator. And_Also short-circuits when any earlier And or And_Also failed.
    ''' Or_Else short-circuits when any earlier Or or Or_Else passed. For example, state [(Or,
    ''' True)] blocks Or_Else but allows And_Also.
    ''' </summary>
    Public Shared Function CanProcessType(ByVal t As CommonShared.EnumBooleanOperatorTypes, ByVal state As List(Of KeyValuePair(Of CommonShared.EnumBooleanOperatorTypes, Boolean))) As Boolean
        If IsTaskType(t) Then
            Return CanProcessTaskType(t, state)
        End If
        If state.Any(Function(v) MarketCondition.IsNotType(v.Key) AndAlso v.Value = True) Then
            Return False
        End If
        If t = CommonShared.EnumBooleanOperatorTypes.And_Also Then
            'AlsoParent ignored, make sure there is not an actual previous state Also ignored
            If state.Any(Function(v) MarketCondition.IsAndType(v.Key) AndAlso v.Value = False) Then
                Return False
            End If
        End If
        If t = CommonShared.EnumBooleanOperatorTypes.Or_Else Then
            'AlsoParent ignored, make sure there is not a previous state Also ignored
            If state.Any(Function(v) MarketCondition.IsORType(v.Key) AndAlso v.Value = True) Then
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' First_Task and Last_Task always run. The two conditional last-task types are first blocked
    ''' by any passed Not. Last_Task_If_All_Passed then needs every entry to be an And/Or type that
    ''' passed, so a failed Not or any task entry in state makes it false; an empty state passes
    ''' because All is true on an empty list. Last_Task_If_Any_Passed needs at least one passed
    ''' And/Or entry, so an empty state fails.
    ''' </summary>
    Private Shared Function CanProcessTaskType(ByVal t As CommonShared.EnumBooleanOperatorTypes, ByVal state As List(Of KeyValuePair(Of CommonShared.EnumBooleanOperatorTypes, Boolean))) As Boolean
        Select Case t
            Case CommonShared.EnumBooleanOperatorTypes.First_Task, CommonShared.EnumBooleanOperatorTypes.Last_Task : Return True
            Case CommonShared.EnumBooleanOperatorTypes.Last_Task_If_All_Passed
                If state.Any(Function(x) MarketCondition.IsNotType(x.Key) AndAlso x.Value = True) Then
                    Return False
                End If
                Return state.All(Function(x) (MarketCondition.IsAndType(x.Key) OrElse MarketCondition.IsORType(x.Key)) AndAlso x.Value = True)
            Case CommonShared.EnumBooleanOperatorTypes.Last_Task_If_Any_Passed
                If state.Any(Function(x) MarketCondition.IsNotType(x.Key) AndAlso x.Value = True) Then
                    Return False
                End If
                Return state.Any(Function(x) (MarketCondition.IsAndType(x.Key) OrElse MarketCondition.IsORType(x.Key)) AndAlso x.Value = True)
            Case Else : Return False
        End Select
    End Function

    Public Shared Function IsAndType(ByVal t As CommonShared.EnumBooleanOperatorTypes) As Boolean
        Return t = CommonShared.EnumBooleanOperatorTypes.And OrElse
                       t = CommonShared.EnumBooleanOperatorTypes.And_Also
    End Function

    Public Shared Function IsNotType(ByVal t As CommonShared.EnumBooleanOperatorTypes) As Boolean
        Return t = CommonShared.EnumBooleanOperatorTypes.Not
    End Function

    Public Shared Function IsORType(ByVal t As CommonShared.EnumBooleanOperatorTypes) As Boolean
        Return t = CommonShared.EnumBooleanOperatorTypes.Or OrElse
                       t = CommonShared.EnumBooleanOperatorTypes.Or_Else
    End Function

    ''' <summary>
    ''' Deep copy by an XML round trip through the serialization path. Save writes Items, so the
    ''' copy includes the whole subtree with new node instances.
    ''' </summary>
    Public Overrides Function Copy() As Object
        Return CopyUsingXML()
    End Function

    ''' <summary>
    ''' A node counts as ignored when its action is Ignore or Ignore_Current_And_Sub_Conditions, or
    ''' when it is disabled. A disabled node's children are not ignored by this test; IgnoreChildren
    ''' governs them.
    ''' </summary>
    Public Function IgnoreMe() As Boolean
        Select Case ActionType
            Case EnumActionTypes.Ignore, EnumActionTypes.Ignore_Current_And_Sub_Conditions : Return True
            Case Else : Return IsEnabled = False
        End Select
    End Function

    ''' <summary>
    ''' Children are skipped for Ignore_Current_And_Sub_Conditions and, until this node becomes
    ''' valid, under the Ignore_Children_Til_Valid_Then_Disable_Siblings behavior.
    ''' </summary>
    Public Function IgnoreChildren() As Boolean
        Select Case ActionType
            Case EnumActionTypes.Ignore_Current_And_Sub_Conditions : Return True
        End Select
        Select Case _ConditionValidateBehavior
            Case EnumValidationBehavior.Ignore_Children_Til_Valid_Then_Disable_Siblings : Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Checks run in a fixed order. First an input that skips child strategies, then the
    ''' Percentage_Valid and Property_Extension types, whose children are never walked here. Then an
    ''' ignored current status. Finally the validation behavior: Check_Sub_Conditions_Once_Valid
    ''' needs this node to have passed.
    ''' </summary>
    Public Function CanCheckChildren(ByVal Current As MarketConditionStatus) As Boolean
        If (Input IsNot Nothing AndAlso Input.IgnoreProcessingChildStrategies) Then Return False
        Select Case _ConditionType
            Case EnumConditionTypes.Percentage_Valid, EnumConditionTypes.Property_Extension
                Return False
        End Select

        If Current.IgnoreProcessing Then Return False
        Select Case _ConditionValidateBehavior
            Case EnumValidationBehavior.Check_Sub_Conditions_Once_Valid
                Return Current.HasErrors() = False AndAlso IgnoreChildren() = False
            Case EnumValidationBehavior.Ignore_Children_Til_Valid_Then_Disable_Siblings : Return False
            Case Else
                Return IgnoreChildren() = False
        End Select
    End Function

    ''' <summary>
    ''' True when at least one direct child is enabled; deeper descendants are not inspected.
    ''' </summary>
    Public Function HasEnabledConditions() As Boolean
        Return Items.Any(Function(c) c.IsEnabled)
    End Function

    Public Function HasConditions() As Boolean
        Return Items.Count > 0
    End Function
    ''' <summary>
    ''' RealCount includes this node itself, so an enabled node with no children still reports real
    ''' conditions.
    ''' </summary>
    Public Function HasRealConditions() As Boolean
        Return RealCount() > 0
    End Function

    ''' <summary>
    ''' Counts only descendants, stopping below any node whose children are ignored.
    ''' </summary>
    Public Function HasLiveChildrenConditions() As Boolean
        Return RealChildrenCount() > 0
    End Function

    Private _IsGlobal As Boolean
    Public Property IsGlobal() As Boolean
        Get
            Return _IsGlobal
        End Get
        Set(ByVal value As Boolean)
            _IsGlobal = value
        End Set
    End Property


    Private _GlobalType As EnumGlobalTypesApply
    Public Property GlobalType() As EnumGlobalTypesApply
        Get
            Return _GlobalType
        End Get
        Set(ByVal value As EnumGlobalTypesApply)
            _GlobalType = value
        End Set
    End Property

    Private _IsLinked As Boolean
    Public Property IsLinked() As Boolean
        Get
            Return _IsLinked
        End Get
        Set(ByVal value As Boolean)
            _IsLinked = value
        End Set
    End Property


#Region "   TIMEZONES"
    Private _TimeZoneType As EnumTimeZoneType = EnumTimeZoneType.Use_Local_Time
    Public Property TimeZoneType() As EnumTimeZoneType
        Get
            Return _TimeZoneType
        End Get
        Set(ByVal value As EnumTimeZoneType)
            _TimeZoneType = value
        End Set
    End Property

    Private _TimeZone As Integer
    Public Property TimeZone() As Integer
        Get
            Return _TimeZone
        End Get
        Set(ByVal value As Integer)
            _TimeZone = value
        End Set
    End Property
#End Region

    Private _ConditionValidateBehavior As EnumValidationBehavior
    Public Property ConditionValidateBehavior() As EnumValidationBehavior
        Get
            Return _ConditionValidateBehavior
        End Get
        Set(ByVal value As EnumValidationBehavior)
            _ConditionValidateBehavior = value
        End Set
    End Property

    Private _IsEnabled As Boolean = True
    Public Property IsEnabled() As Boolean
        Get
            Return _IsEnabled
        End Get
        Set(ByVal value As Boolean)
            _IsEnabled = value
            NotifyChange()
        End Set
    End Property

    Private _IsExpanded As Boolean = True
    Public Property IsExpanded() As Boolean
        Get
            Return _IsExpanded
        End Get
        Set(ByVal value As Boolean)
            _IsExpanded = value
            NotifyChange()
        End Set
    End Property

    ''' <summary>
    ''' Start and end default to the current EST time and one day later, so a new Time condition
    ''' begins with a one-day window.
    ''' </summary>
    Private _ValueDateStart As Date = MarketMath.TimeEST()
    Public Property ValueDateStart() As Date
        Get
            Return _ValueDateStart
        End Get
        Set(ByVal value As Date)
            _ValueDateStart = value
            NotifyChange()
        End Set
    End Property
    Public Sub ValidateValueDateEnd()
    End Sub

    Public Sub ValidateValueDateStart()
    End Sub

    Private _ValueDateEnd As Date = MarketMath.TimeEST().AddDays(1)
    Public Property ValueDateEnd() As Date
        Get
            Return _ValueDateEnd
        End Get
        Set(ByVal value As Date)
            _ValueDateEnd = value
            NotifyChange()
        End Set
    End Property

    ''' <summary>
    ''' Builds the subject phrase of the auto title for each condition type, falling back to " " for
    ''' unlisted types. For the signal-like types it also normalizes _Attribute in place: a missing
    ''' or unsupported value is replaced with a default. Because the backing field is written
    ''' directly, building a title can change the stored attribute without raising a change
    ''' notification.
    ''' </summary>
    Private Function AttributeWithTitle() As String
        Select Case _ConditionType

            Case EnumConditionTypes.Quote, MarketCondition.EnumConditionTypes.Quote_From_Order
                Dim sPre As String = ""
                ' Quote_From_Order has no symbol of its own, so a fixed label replaces the quote
                ' symbol as prefix.
                If _ConditionType = EnumConditionTypes.Quote_From_Order Then sPre = "Order Quote" Else sPre = Quote.symbol
                Try
                    ' If the attribute's display name cannot be resolved, the catch returns just
                    ' the prefix, turning a missing prefix into an empty string.
                    Return String.Format("{0} {1} ", sPre, If(Attribute = Nothing, "", Quote.GetPropertyDisplayName(Attribute).Trim))
                Catch
                    If sPre = Nothing Then sPre = ""
                    Return sPre
                End Try
            Case EnumConditionTypes.Time
                Dim t As Decimal
                ' Attribute holds an EnumTimeTypes number as text. For example "2" becomes "life
                ' span in", plus the unit name appended by AdditonalTimeString. A non-numeric
                ' attribute yields just "Time".
                If Decimal.TryParse(Attribute, t) Then
                    Try
                        If Attribute = Nothing Then Attribute = 1
                        Return CType(CInt(Attribute), EnumTimeTypes).ToString.Replace("_", " ").ToLower & AdditonalTimeString()
                    Catch
                        Return "Time"
                    End Try
                Else
                    Return "Time"
                End If
            Case EnumConditionTypes.News

                Return String.Format("'{0}' rank", News.Title)
            Case EnumConditionTypes.Script_garleDor__Obsolete, EnumConditionTypes.Scripting
                Return "Scripting Code returns True"
            Case EnumConditionTypes.Formula
                Return "Formula returns a value"
            Case EnumConditionTypes.Property_Extension
                Return Addin_SubTitle()
            Case EnumConditionTypes.Box
                Return Addin_SubTitle()
            Case EnumConditionTypes.Strategy_Link, EnumConditionTypes.Folder
                Return ""
            Case EnumConditionTypes.Percentage_Valid
                Return String.Format("{0}% of children strategies are valid", Probability)
            ' Missing attributes default to 3 for Signal and Data_Mining, 2 for the pattern types
            ' and 1 for Quote_Signal.
            Case EnumConditionTypes.Data_Mining, EnumConditionTypes.Quote_Signal, EnumConditionTypes.Signal,
                    EnumConditionTypes.Candlestick_Pattern, EnumConditionTypes.Chart_Pattern
                Try
                    If Attribute = Nothing Then
                        If _ConditionType = EnumConditionTypes.Signal OrElse _ConditionType = EnumConditionTypes.Box OrElse _ConditionType = EnumConditionTypes.Data_Mining Then
                            _Attribute = 3
                        End If
                        If _ConditionType = EnumConditionTypes.Candlestick_Pattern Then
                            _Attribute = 2
                        End If
                        If _ConditionType = EnumConditionTypes.Chart_Pattern Then
                            _Attribute = 2
                        End If
                        If _ConditionType = EnumConditionTypes.Quote_Signal Then
                            _Attribute = 1
                        End If
                    Else
                        ' Existing attributes are kept only when they name a supported option.
                        ' Signal and Data_Mining keep the six buy/sell/any life-span or
                        ' last-signal values. Quote_Signal keeps 1 to 4. The pattern types keep
                        ' only 2. Anything else is reset to the default.
                        Select Case _ConditionType
                            Case EnumConditionTypes.Data_Mining, EnumConditionTypes.Signal, EnumConditionTypes.Box
                                If Not (IsNumeric(_Attribute) AndAlso (CInt(Attribute) = EnumTimeTypes.Buy_Signal_Life_Span_In OrElse
                                                                      CInt(Attribute) = EnumTimeTypes.Sell_Signal_Life_Span_In OrElse
                                                                      CInt(Attribute) = EnumTimeTypes.Any_Signal_Life_Span_In OrElse
                                                                      CInt(Attribute) = EnumTimeTypes.Last_Signal_is_Any OrElse
                                                                      CInt(Attribute) = EnumTimeTypes.Last_Signal_is_Buy OrElse
                                                                      CInt(Attribute) = EnumTimeTypes.Last_Signal_is_Sell)) Then
                                    _Attribute = 3
                                End If
                            Case EnumConditionTypes.Quote_Signal
                                If Not (IsNumeric(_Attribute) AndAlso (CInt(Attribute) = 1 OrElse CInt(Attribute) = 2 OrElse CInt(Attribute) = 4 OrElse CInt(Attribute) = 3)) Then
                                    _Attribute = 1
                                End If
                            Case EnumConditionTypes.Candlestick_Pattern, EnumConditionTypes.Chart_Pattern
                                If Not IsNumeric(_Attribute) OrElse CInt(Attribute) <> 2 Then
                                    _Attribute = 2
                                End If
                        End Select
                    End If
                    If _ConditionType = EnumConditionTypes.Quote_Signal Then
                        ' Quote_Signal reads the attribute as a signal type from SignalOutputItem
                        ' instead of a time type, so its wording comes from that enum's member
                        ' names.
                        Return String.Format("{0} signals {1}", If(Me.Addin Is Nothing, "Solution", Me.Addin.Title) & Addin_SubTitle(), CType(CInt(_Attribute), Addin.SignalOutputItem.EnumSignalType).ToString.ToLower.Replace("_", " "))
                    End If
                    ' The other signal-like types read the attribute as a time type. For example 3
                    ' gives "buy signal life span in" followed by the unit name, prefixed by the
                    ' add-in title and input subtitle, or "Solution" when no add-in is set.
                    Return String.Format("{0} {1}", If(Me.Addin Is Nothing, "Solution", Me.Addin.Title) & Addin_SubTitle(), CType(CInt(_Attribute), EnumTimeTypes).ToString.ToLower.Replace("_", " ") & AdditonalTimeString())
                Catch
                    ' Any conversion failure above drops the attribute wording and falls back to
                    ' "<title> value".
                    Return String.Format("{0} value", If(Me.Addin Is Nothing, "Solution", Me.Addin.Title & Addin_SubTitle()))
                End Try
            Case EnumConditionTypes.Technical, MarketCondition.EnumConditionTypes.Price_Level
                Return String.Format("{0} value", If(Me.Addin Is Nothing, "Solution", Me.Addin.Title & Addin_SubTitle()))
            Case EnumConditionTypes.Strategy_Utility
                Return String.Format("{0}", If(Me.Addin Is Nothing, "Solution", Me.Addin.Title & Addin_SubTitle()))
            Case EnumConditionTypes.Notification
                Return String.Format("{0}", If(Me.Addin Is Nothing, "Solution", Me.Addin.Title & Addin_SubTitle()))
        End Select
        Return " "
    End Function

    Public Function TitleIsEmpty() As Boolean
        Return String.IsNullOrEmpty(_Title)
    End Function


    ''' <summary>
    ''' Adds the unit name only for time types whose enum name ends in "_In", the life-span style
    ''' types measured in Signal_Life_Units. Other types, or an attribute that cannot be converted,
    ''' add nothing.
    ''' </summary>
    Private Function AdditonalTimeString() As String
        Try
            Return IIf(CType(_Attribute, EnumTimeTypes).ToString.EndsWith("_In"), " " & Signal_Life_Units.ToString.ToLower.Replace("_", " "), "")
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Returns the input's subtitle with a leading space, so callers can concatenate it directly
    ''' after a title.
    ''' </summary>
    Private Function Addin_SubTitle() As String
        If Input IsNot Nothing Then
            Return " " & Input.SubTitle
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Builds the comparison part of the auto title from the lower-cased operator name and the
    ''' values. With Between, Value1 "10" and Value2 "20" the result is "between 10 and 20".
    ''' </summary>
    Private Function ValueComapareString() As String
        Dim OpString As String = ""
        OpString = _Operator.ToString.Replace("_", " ").ToLower


        ' AndAlso binds tighter than OrElse here, so the numeric check applies only to Signal. For
        ' Signal, Box and Data_Mining conditions whose attribute is Data_Mining_Type or
        ' Box_Open_or_Close_Type, the comparison text is empty.
        If IsNumeric(Attribute) AndAlso _ConditionType = EnumConditionTypes.Signal OrElse
            _ConditionType = EnumConditionTypes.Box OrElse
            _ConditionType = EnumConditionTypes.Data_Mining Then
            Select Case CInt(Attribute)
                Case EnumSignalTypes.Data_Mining_Type
                    Return ""
                Case EnumSignalTypes.Box_Open_or_Close_Type
                    Return ""
                Case Else

            End Select
        End If

        Select Case _ConditionType
            Case EnumConditionTypes.Notification, EnumConditionTypes.Scripting : Return ""
        End Select
        ' The enum name would read "not equals", so it is replaced with phrasing that fits before
        ' a value.
        Select Case _Operator
            Case EnumOperatorTypes.Not_Equals : OpString = "not equal to"
        End Select
        Dim sValue1 As String = ""
        Dim sValue2 As String = ""
        Dim sAndItem As String = ""
        ' The joiner is set only for two-value operators, so single-value comparisons read e.g.
        ' "less than or equal 5" with no trailing "and".
        If RequiresBothCompareValues() Then sAndItem = " and "
        Select Case _ConditionType
            Case EnumConditionTypes.Quote_Signal, EnumConditionTypes.Percentage_Valid, EnumConditionTypes.Strategy_Utility : Return " "
            Case EnumConditionTypes.Quote, MarketCondition.EnumConditionTypes.Quote_From_Order, EnumConditionTypes.News, MarketCondition.EnumConditionTypes.Data_Mining,
                    EnumConditionTypes.Signal, EnumConditionTypes.Technical, EnumConditionTypes.Candlestick_Pattern, EnumConditionTypes.Chart_Pattern,
                    EnumConditionTypes.Formula, EnumConditionTypes.Price_Level, MarketCondition.EnumConditionTypes.Box
                sValue1 = Value1
                If RequiresBothCompareValues() Then
                    sValue2 = Value2
                End If

            ' Clock-based time types show their dates formatted to match the type. Life-span types
            ' show the raw numbers. Any other time type shows only the operator.
            Case EnumConditionTypes.Time

                Dim sFormat As String = Nothing
                Select Case TimeType
                    Case MarketCondition.EnumTimeTypes.Time_of_Day, MarketCondition.EnumTimeTypes.Date_and_Time, MarketCondition.EnumTimeTypes.Day_of_the_Week
                        Select Case TimeType
                            Case EnumTimeTypes.Date_and_Time : sFormat = "M/dd/yyyy h:mm tt"
                            Case EnumTimeTypes.Day_of_the_Week : sFormat = "dddd h:mm tt"
                            Case EnumTimeTypes.Time_of_Day : sFormat = "h:mm tt"
                        End Select
                        sValue1 = ValueDateStart.ToString(sFormat)
                        If RequiresBothCompareValues() Then sValue2 = ValueDateEnd.ToString(sFormat)
                    Case MarketCondition.EnumTimeTypes.Life_Span_In, MarketCondition.EnumTimeTypes.From_First_Requested_In
                        sValue1 = Value1
                        If RequiresBothCompareValues() Then sValue2 = Value2
                End Select
            Case EnumConditionTypes.Script_garleDor__Obsolete : Return " "
        End Select

        ' Unused parts are empty strings, and Trim removes the spaces they leave at either end.
        Return String.Format("{0} {1}{2}{3}", OpString, sValue1, sAndItem, sValue2).Trim

    End Function

    ''' <summary>
    ''' Supplies the verb between subject and comparison. The listed signal, technical and utility
    ''' types read naturally without it and get a single space. Otherwise operator values 0 to 3 and
    ''' 5 to 8, taken as integers, get " is ".
    ''' </summary>
    Private Function ValueIs() As String
        If IsNumeric(Attribute) AndAlso IsSignalConditionType(_ConditionType) Then
            Select Case CInt(Attribute)
                Case EnumSignalTypes.Data_Mining_Type
                    Return ""
                Case EnumSignalTypes.Box_Open_or_Close_Type
                    Return ""
                Case Else

            End Select
        End If
        Select Case _ConditionType
            Case EnumConditionTypes.Signal, EnumConditionTypes.Quote_Signal,
                    EnumConditionTypes.Data_Mining, EnumConditionTypes.Notification,
                    EnumConditionTypes.Technical,
                    MarketCondition.EnumConditionTypes.Candlestick_Pattern,
                    MarketCondition.EnumConditionTypes.Chart_Pattern,
                    MarketCondition.EnumConditionTypes.Script_garleDor__Obsolete, MarketCondition.EnumConditionTypes.Formula,
                    MarketCondition.EnumConditionTypes.Box,
                    EnumConditionTypes.Percentage_Valid, EnumConditionTypes.Strategy_Utility,
                    EnumConditionTypes.Price_Level : Return " "
        End Select

        Select Case CInt(Me.Operator)
            Case 0 To 3, 5 To 8 : Return " is "
            Case Else
                Return " "
        End Select

    End Function

    Private Function IsSignalConditionType(ByVal t As MarketCondition.EnumConditionTypes) As Boolean
        Return t = EnumConditionTypes.Signal OrElse
            t = EnumConditionTypes.Data_Mining OrElse
            t = MarketCondition.EnumConditionTypes.Box

    End Function

    ''' <summary>
    ''' Title used when the user has not typed one. Folder and Strategy_Link nodes are described by
    ''' type, with the link showing its file name. Box, Scripting, Property_Extension and
    ''' Notification use the subject phrase alone. The rest read as "&lt;action&gt; if
    ''' &lt;subject&gt;&lt;is&gt;&lt;comparison&gt;".
    ''' </summary>
    Public Function GetAutoTitle() As String
        Select Case _ConditionType
            Case MarketCondition.EnumConditionTypes.Notification : Return AttributeWithTitle().Trim
            Case MarketCondition.EnumConditionTypes.Folder : Return _ConditionType.ToString.Replace("_", " ")
            Case MarketCondition.EnumConditionTypes.Strategy_Link
                Dim sResults As String = _ConditionType.ToString.Replace("_", " ")
                Try
                    ' Only the file name without its extension is shown, e.g. a link to
                    ' Trend.Strategy reads "Strategy Link - [ Trend ]". An invalid path is
                    ' swallowed and leaves just the type name.
                    If StrategyLinkLocation <> Nothing Then
                        Dim LinkFile As New IO.FileInfo(StrategyLinkLocation)
                        sResults &= " - [ " & LinkFile.Name.Replace(LinkFile.Extension, "") & " ]"
                    End If
                Catch

                End Try
                If StrategyLinkPublishOnExit Then
                    sResults &= " < Auto Saved >"
                End If
                Return sResults
            Case MarketCondition.EnumConditionTypes.Box
                Return AttributeWithTitle().Trim
            Case MarketCondition.EnumConditionTypes.Scripting, MarketCondition.EnumConditionTypes.Property_Extension
                Return AttributeWithTitle().Trim
            Case Else
                ' Ignore actions make the comparison irrelevant, so only the action wording is
                ' shown, e.g. "Ignore Current And Sub Conditions".
                If _ActionType.ToString.ToLower.Contains("ignore") Then
                    Return String.Format("{0}", _ActionType.ToString.Replace("_", " "))
                End If
                ' Index 4 is an empty string, so the leading space it leaves is trimmed away,
                ' giving text like "Valid if <subject> is <comparison>".
                Return String.Format("{4} {0} if {1}{3}{2} ", _ActionType.ToString.Replace("_", " "), AttributeWithTitle.Trim, ValueComapareString.Trim, ValueIs, "").Trim
        End Select

    End Function

#Region "  Bridge"
    ''' <summary>
    ''' The add-in class that supplies this condition; its Title prefixes the auto titles of add-in
    ''' based condition types, and Save writes it under an Addin element.
    ''' </summary>
    Private _Addin As Addin.AddinClassInfo
    Public Property Addin() As Addin.AddinClassInfo
        Get
            Return _Addin
        End Get
        Set(ByVal value As Addin.AddinClassInfo)
            _Addin = value
            NotifyChange("Addin")
        End Set
    End Property

    ''' <summary>
    ''' The add-in input holding this condition's settings. It drives subtitles, placeholder titles,
    ''' validation, module lookup and the Box content-protection path in Load and Save.
    ''' </summary>
    Private _Input As Addin.InputBase
    Public Property Input() As Addin.InputBase
        Get
            Return _Input
        End Get
        Set(ByVal value As Addin.InputBase)
            _Input = value
            NotifyChange("Input")
        End Set
    End Property

    Private _Output As Addin.OutputBase

#End Region

    ''' <summary>
    ''' The getter creates an empty formula on first use, so callers never receive Nothing.
    ''' Assigning Nothing only holds until the next read.
    ''' </summary>
    Private _Formula As MarketConditionFormula
    Public Property Formula() As MarketConditionFormula
        Get
            If _Formula Is Nothing Then _Formula = New MarketConditionFormula
            Return _Formula
        End Get
        Set(ByVal value As MarketConditionFormula)
            _Formula = value
            NotifyChange("Formula")
        End Set
    End Property

    ''' <summary>
    ''' Lazily created like Formula; GetConditionStatus(Quote) reads values from the quote it is
    ''' passed, while Load and Save use this instance.
    ''' </summary>
    Private _Quote As Quote
    Public Property Quote() As Quote
        Get
            If _Quote Is Nothing Then _Quote = New Quote
            Return _Quote
        End Get
        Set(ByVal value As Quote)
            _Quote = value
            NotifyChange("Quote")
        End Set
    End Property

    Public Property News() As NewsSource
        Get
            If _News Is Nothing Then _News = New NewsSource
            Return _News
        End Get
        Set(ByVal value As NewsSource)
            _News = value
            NotifyChange("News")
        End Set
    End Property

    Public Property ScriptCode() As Scripting.ScriptBase
        Get
            If _ScriptCode Is Nothing Then _ScriptCode = New Scripting.ScriptBase
            Return _ScriptCode
        End Get
        Set(ByVal value As Scripting.ScriptBase)
            _ScriptCode = value
            NotifyChange("ScriptCode")
        End Set
    End Property

    ''' <summary>
    ''' Custom conditions are those in either rule group; only the ConditionRuleRoot group counts as
    ''' the rule root.
    ''' </summary>
    Public Function IsConditionRuleRoot() As Boolean
        Return _ConditionGroup = EnumConditionGroup.ConditionRuleRoot
    End Function
    Public Function IsCustomCondition() As Boolean
        Return _ConditionGroup = EnumConditionGroup.ConditionRule OrElse _ConditionGroup = EnumConditionGroup.ConditionRuleRoot
    End Function

    Private _ConditionGroup As EnumConditionGroup
    Public Property ConditionGroup() As EnumConditionGroup
        Get
            Return _ConditionGroup
        End Get
        Set(ByVal value As EnumConditionGroup)
            _ConditionGroup = value
            NotifyChange()
        End Set
    End Property


    ''' <summary>
    ''' Root system nodes and nodes in the Root group cannot be deleted; every other node can.
    ''' </summary>
    Public Function CanDelete() As Boolean
        Return _IsRootSystemType = False AndAlso _ConditionGroup <> EnumConditionGroup.Root
    End Function
    Private _IsRootSystemType As Boolean
    Public Property IsRootSystemType() As Boolean
        Get
            Return _IsRootSystemType
        End Get
        Set(ByVal value As Boolean)
            _IsRootSystemType = value
            NotifyChange()
        End Set
    End Property

    Public Sub Reset()
        For Each m In Items
            m.Reset()
        Next
    End Sub

    ''' <summary>
    ''' Compares the absolute minute distance between the two times with Value1 and Value2, both
    ''' converted from Signal_Life_Units to minutes. The direction of the difference is therefore
    ''' ignored.
    ''' </summary>
    Public Function CompareTimeSpanInMinutes(ByVal CurrentTime As DateTime, ByVal d As DateTime) As Boolean
        Return CommonShared.CompareValues(CDec(Math.Abs(CurrentTime.Subtract(d).TotalMinutes)),
                                                _Operator,
                                                CommonShared.ToMinutes(Signal_Life_Units, CDec(Value1)),
                                                CommonShared.ToMinutes(Signal_Life_Units, CDec(Value2)))
    End Function

    ''' <summary>
    ''' Compares a numeric input with Value1 and Value2 using the node's operator; the string values
    ''' are converted to Decimal here, so a non-numeric value fails in the conversion.
    ''' </summary>
    Public Function CompareNumbers(ByVal InputValue As Decimal) As Boolean
        Return CommonShared.CompareValues(InputValue,
                                               _Operator,
                                               CDec(Value1),
                                               CDec(Value2))
    End Function


    ''' <summary>
    ''' Moves a time onto the first day of the current EST year, so two values compare only by their
    ''' time of day.
    ''' </summary>
    Private Function JustTimeOfDay(ByVal timeValue As Date) As Date
        Return New Date(MarketMath.TimeEST.Year, 1, 1, timeValue.Hour, timeValue.Minute, timeValue.Second, timeValue.Millisecond)

    End Function
    ''' <summary>
    ''' Keeps the clock time of timeValue but the calendar day of dayValue.
    ''' </summary>
    Private Function JustTimeOfDayFromDay(ByVal timeValue As Date, ByVal dayValue As Date) As Date
        Return New Date(dayValue.Year, dayValue.Month, dayValue.Day, timeValue.Hour, timeValue.Minute, timeValue.Second, timeValue.Millisecond)

    End Function


    Private Function JustDateNoHourSec(ByVal dateValue As Date) As Date
        Return New Date(dateValue.Year, dateValue.Month, dateValue.Day)

    End Function

    ''' <summary>
    ''' Set on the first From_First_Requested_In evaluation and then kept for this instance's
    ''' lifetime, so later evaluations count elapsed minutes from that first request.
    ''' </summary>
    Private FirstRequested As Date

    ''' <summary>
    ''' Chooses the comparison domain by time type. Day_of_the_Week moves start and end into the
    ''' week of d, keeping their weekday and clock time, and compares d itself. Time_of_Day strips
    ''' all three values to clock time. Life-span types compare elapsed minutes. Date_and_Time
    ''' compares the raw dates.
    ''' </summary>
    Private Function CompareTimeTest(ByVal d As DateTime) As Boolean
        Dim Min As Object = ValueDateStart
        Dim Max As Object = ValueDateEnd
        Dim InputValue As Object = d
        Select Case _TimeType
            Case EnumTimeTypes.Day_of_the_Week
                ' Each value's weekday and time of day, in the week of d.
                Min = JustTimeOfDayFromDay(CDate(Min), MarketMath.GetXDayInWeek(d, CDate(Min).DayOfWeek))
                Max = JustTimeOfDayFromDay(CDate(Max), MarketMath.GetXDayInWeek(d, CDate(Max).DayOfWeek))
            Case EnumTimeTypes.Time_of_Day
                Min = JustTimeOfDay(CDate(Min))
                Max = JustTimeOfDay(CDate(Max))
                InputValue = JustTimeOfDay(CDate(InputValue))
            ' Elapsed minutes are measured from Created, or from the first request for
            ' From_First_Requested_In. For example, with Created at 10:00, d at 10:45 and Value1
            ' 30 in minutes, Greater_Than compares 45 with 30 and passes. A value that will not
            ' convert makes the condition fail.
            Case EnumTimeTypes.Life_Span_In, EnumTimeTypes.From_First_Requested_In
                Try
                    Min = CommonShared.ToMinutes(Signal_Life_Units, CDec(Value1))

                    If RequiresBothSignalCompareFields() Then
                        Max = CommonShared.ToMinutes(Signal_Life_Units, CDec(Value2))
                    End If
                    Dim ZeroPoint As Date = Created
                    If _TimeType = EnumTimeTypes.From_First_Requested_In Then
                        If FirstRequested = Nothing Then
                            FirstRequested = d
                        End If
                        ZeroPoint = FirstRequested
                    End If
                    InputValue = d.Subtract(ZeroPoint).TotalMinutes
                Catch
                    Return False
                End Try

        End Select
        Return CommonShared.CompareValues(InputValue,
                                               _Operator,
                                               Min,
                                               Max)

    End Function

    ''' <summary>
    ''' Asks CommonShared whether the operator needs a second value, whereas
    ''' RequiresBothCompareValues tests three operators directly.
    ''' </summary>
    Private Function RequiresBothSignalCompareFields() As Boolean
        Return CommonShared.RequiresSecondValue(_Operator)
    End Function

    ''' <summary>
    ''' Set by ApplyFinalRules when a behavior rule finds the node valid, and read then reset by
    ''' ApplyDisableSiblingBehaviorRule in the same evaluation pass.
    ''' </summary>
    Private ConditionMet As Boolean

    ''' <summary>
    ''' Runs after every GetConditionStatus comparison. Invalid inverts the outcome: a failure's
    ''' errors are cleared and a pass gets an error. Ignore always passes.
    ''' Check_Until_Valid_Then_Pass_Through turns the action into Ignore once the node passes, so
    ''' every later evaluation takes the Ignore branch. Check_Until_Valid_Then_Disable disables the
    ''' node instead, so IgnoreMe is true from then on.
    ''' </summary>
    Public Sub ApplyFinalRules(ByVal cs As MarketConditionStatus)
        If ActionType = EnumActionTypes.Invalid Then
            If cs.HasErrors Then
                cs.Errors.Clear()
            Else
                cs.Errors.Add("Error")
            End If
        End If
        If ActionType = EnumActionTypes.Ignore Then
            cs.Errors.Clear()
            ConditionMet = True
            Return
        End If

        Select Case ConditionValidateBehavior
            Case EnumValidationBehavior.Check_Until_Valid_Then_Pass_Through
                If Not cs.HasErrors Then
                    ActionType = EnumActionTypes.Ignore
                    ConditionMet = True
                End If
            Case EnumValidationBehavior.Check_Until_Valid_Then_Disable
                If Not cs.HasErrors Then
                    IsEnabled = False
                    ConditionMet = True
                    Return
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Fires once: when the node has passed, it switches to Ignore with Check_Every_Time and
    ''' disables its siblings. The status then gets an error, and a failed entry for this operator
    ''' is appended to the state list. Later CanProcessType calls in the same pass see this node as
    ''' not passed.
    ''' </summary>
    Public Sub ApplyDisableSiblingBehaviorRule(ByVal e As ObjectModel.ObservableCollection(Of MarketCondition), ByVal cs As MarketConditionStatus, ByVal state As List(Of KeyValuePair(Of CommonShared.EnumBooleanOperatorTypes, Boolean)))
        Select Case ConditionValidateBehavior
            Case EnumValidationBehavior.Ignore_Children_Til_Valid_Then_Disable_Siblings
                If ConditionMet OrElse cs.Errors.Count <= 0 Then
                    ActionType = EnumActionTypes.Ignore
                    ConditionValidateBehavior = EnumValidationBehavior.Check_Every_Time
                    DisableSiblingsIfConfigured(e)
                    cs.AddError(_BooleanOperator, "Check_Until_Valid_Disable_Siblings : Logic 1005")
                    ConditionMet = False
                    state.Add(New KeyValuePair(Of CommonShared.EnumBooleanOperatorTypes, Boolean)(BooleanOperator, False))
                End If
        End Select
    End Sub



    ''' <summary>
    ''' Each overload builds a fresh status, adds an error when its comparison fails, and then
    ''' applies the final rules. The function name serves as the return variable throughout. This
    ''' one compares the news rank.
    ''' </summary>
    Public Function GetConditionStatus(ByVal q As NewsSource) As MarketConditionStatus
        GetConditionStatus = New MarketConditionStatus
        If Not CompareNumbers(q.Rank) Then GetConditionStatus.Errors.Add("Error")
        ApplyFinalRules(GetConditionStatus)
    End Function
    ''' <summary>
    ''' Reads the quote value named by _Attribute and compares it as a Decimal. A value that cannot
    ''' be converted throws here rather than adding an error.
    ''' </summary>
    Public Function GetConditionStatus(ByVal q As Quote) As MarketConditionStatus
        GetConditionStatus = New MarketConditionStatus
        If Not CompareNumbers(CDec(q.GetValueByName(_Attribute))) Then GetConditionStatus.Errors.Add("Error")
        ApplyFinalRules(GetConditionStatus)
    End Function
    Public Function GetConditionStatus(ByVal CurrentTime As DateTime) As MarketConditionStatus
        GetConditionStatus = New MarketConditionStatus

        If Not CompareTimeTest(CurrentTime) Then GetConditionStatus.Errors.Add("Error")
        ApplyFinalRules(GetConditionStatus)
    End Function
    ''' <summary>
    ''' m is late bound, so the call is resolved at run time. The evaluated script replaces e, and
    ''' both script errors and a non-True return value fail the condition.
    ''' </summary>
    Public Function GetConditionStatus(ByVal e As Scripting.ScriptBase, ByVal m As Object) As MarketConditionStatus
        GetConditionStatus = New MarketConditionStatus
        e = m.Applications.Scripting.GetConditionResult(e)
        If e.Errors.HasErrors OrElse Not e.ReturnValue = True Then
            GetConditionStatus.Errors.Add("Error")

        End If
        ApplyFinalRules(GetConditionStatus)
    End Function

    ''' <summary>
    ''' Like the previous overload, but passes the request argument to the script. It keeps the
    ''' script's own errors, or reports a false return value with a specific message.
    ''' </summary>
    Public Function GetConditionStatus(ByVal e As Scripting.ScriptBase, ByVal m As Object, ByVal r As MarketConditonRequestArgument) As MarketConditionStatus
        GetConditionStatus = New MarketConditionStatus
        e = m.Applications.Scripting.GetConditionResult(e, r)
        If e.Errors.HasErrors OrElse Not e.ReturnValue = True Then
            If e.Errors.HasErrors Then
                GetConditionStatus.Errors.Add(e.Errors)
            Else
                GetConditionStatus.Errors.Add("Script returned false value")
            End If

        End If
        ApplyFinalRules(GetConditionStatus)
    End Function

    ''' <summary>
    ''' Children of this node; the getter creates the collection on first use, so Items is never
    ''' Nothing. Add and Load set each child's Parent.
    ''' </summary>
    Private _Items As ObjectModel.ObservableCollection(Of MarketCondition)
    Public ReadOnly Property Items() As ObjectModel.ObservableCollection(Of MarketCondition)
        Get
            If _Items Is Nothing Then
                _Items = New ObjectModel.ObservableCollection(Of MarketCondition)
            End If
            Return _Items
        End Get
    End Property

    ''' <summary>
    ''' Root system nodes always report Or whatever was stored. The stored value is kept and
    ''' returned again if the flag is cleared.
    ''' </summary>
    Private _BooleanOperator As CommonShared.EnumBooleanOperatorTypes
    Public Property BooleanOperator() As CommonShared.EnumBooleanOperatorTypes
        Get
            If _IsRootSystemType = True Then
                Return CommonShared.EnumBooleanOperatorTypes.Or
            Else
                Return _BooleanOperator
            End If


        End Get
        Set(ByVal value As CommonShared.EnumBooleanOperatorTypes)
            _BooleanOperator = value
            NotifyChange("BooleanOperator")
        End Set
    End Property

    Private _ActionType As EnumActionTypes
    Public Property ActionType() As EnumActionTypes
        Get
            Return _ActionType
        End Get
        Set(ByVal value As EnumActionTypes)
            _ActionType = value
            NotifyChange("ActionType")
        End Set
    End Property

    ''' <summary>
    ''' Prefixes the title with the upper-cased operator, e.g. And_Also gives "AND ALSO ". Root
    ''' system and Property_Extension nodes get no prefix. A typed title wins over the auto title.
    ''' </summary>
    Public Function GetAutoTitleOrTitle() As String
        Dim BooleanLabel As String
        If _IsRootSystemType OrElse _ConditionType = EnumConditionTypes.Property_Extension Then BooleanLabel = "" Else BooleanLabel = _BooleanOperator.ToString.ToUpper.Trim.Replace("_", " ") & " "
        If TitleIsEmpty() Then
            Return BooleanLabel & GetAutoTitle()
        Else
            Return BooleanLabel & ConvertTitleText(_Title)
        End If

    End Function

    ''' <summary>
    ''' Titles containing both braces are treated as templates that the input fills from its own
    ''' properties; without an input the text is returned unchanged.
    ''' </summary>
    Private Function ConvertTitleText(ByVal strText As String) As String

        If strText.Contains("{") AndAlso _
           strText.Contains("}") _
           AndAlso Input IsNot Nothing Then
            Return Input.GetAutoInputTitleFromObjectProperties(strText)
        End If
        Return strText
    End Function

    <NonSerialized()>
    Public Event OnTitleChanged()
    Private _Title As String = ""
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            ' Exceptions from title-changed handlers are swallowed so that setting a title never
            ' fails.
            _Title = value
            Try
                RaiseEvent OnTitleChanged()
            Catch ex As Exception

            End Try

        End Set
    End Property

    Private _TimeType As EnumTimeTypes
    Public Property TimeType() As EnumTimeTypes
        Get
            Return _TimeType
        End Get
        Set(ByVal value As EnumTimeTypes)
            _TimeType = value
            NotifyChange("TimeType")
        End Set
    End Property

    Private _ConditionType As EnumConditionTypes
    Public Property ConditionType() As EnumConditionTypes
        Get
            Return _ConditionType
        End Get
        Set(ByVal value As EnumConditionTypes)
            _ConditionType = value
            NotifyChange()
        End Set
    End Property
    ''' <summary>
    ''' Only Time conditions store an enum number in Attribute for this check; every other type
    ''' reports False.
    ''' </summary>
    Public Function AttributeValueTypeBaseIsEnum() As Boolean
        Select Case _ConditionType
            Case MarketCondition.EnumConditionTypes.Quote
                Return False
            Case MarketCondition.EnumConditionTypes.Time
                Return True
            Case Else
                Return False
        End Select
    End Function

    Private _Attribute As String
    Public Property Attribute() As String
        Get

            Return _Attribute
        End Get
        Set(ByVal value As String)
            _Attribute = value
            NotifyChange("Attribute")
        End Set
    End Property

    ''' <summary>
    ''' New conditions start as "less than or equal" with both values "0", so a fresh numeric
    ''' condition compares against zero until edited.
    ''' </summary>
    Private _Operator As CommonShared.EnumOperatorTypes = EnumOperatorTypes.Less_Than_or_Equal
    Public Property [Operator]() As CommonShared.EnumOperatorTypes
        Get
            Return _Operator
        End Get
        Set(ByVal value As CommonShared.EnumOperatorTypes)
            _Operator = value
            NotifyChange("Operator")
        End Set
    End Property

    Private _Value1 As String = "0"
    Public Property Value1() As String
        Get
            Return _Value1
        End Get
        Set(ByVal value As String)
            _Value1 = value
            NotifyChange("Value1")
        End Set
    End Property

    Private _Value2 As String = "0"
    Public Property Value2() As String
        Get
            Return _Value2
        End Get
        Set(ByVal value As String)
            _Value2 = value
            NotifyChange("Value2")
        End Set
    End Property

    ''' <summary>
    ''' Only the three between-style operators use Value2; titles and validation rely on this to
    ''' decide whether Value2 matters.
    ''' </summary>
    Public Function RequiresBothCompareValues() As Boolean

        Return _Operator = EnumOperatorTypes.Between OrElse
                        _Operator = EnumOperatorTypes.Not_Between OrElse
                        _Operator = EnumOperatorTypes.Between_Including
    End Function

    Public Function RequiresNumericValue() As Boolean
        Select Case _ConditionType
            Case EnumConditionTypes.Quote : Return True
            Case Else : Return False
        End Select
    End Function
    ''' <summary>
    ''' Clock-based time types need a time entry; life-span types use numbers instead, and non-Time
    ''' conditions never need one.
    ''' </summary>
    Public Function RequiresTime() As Boolean
        Select Case _ConditionType
            Case EnumConditionTypes.Time : Return Not (_TimeType = EnumTimeTypes.Life_Span_In OrElse
                                                       _TimeType = EnumTimeTypes.From_First_Requested_In)
            Case Else : Return False
        End Select
    End Function

    ''' <summary>
    ''' Reads the time type from _Attribute, not _TimeType. It is true only when the attribute is a
    ''' defined EnumTimeTypes number equal to Date_and_Time (1) or Day_of_the_Week (5). A
    ''' non-numeric, undefined or missing attribute gives False.
    ''' </summary>
    Public Function RequiresDate() As Boolean
        Select Case _ConditionType
            Case EnumConditionTypes.Quote : Return False
            Case EnumConditionTypes.Time
                If Not _Attribute = Nothing Then
                    Try
                        If IsNumeric(_Attribute) AndAlso [Enum].IsDefined(GetType(EnumTimeTypes), CInt(_Attribute)) Then
                            Return CInt(_Attribute) = EnumTimeTypes.Date_and_Time OrElse CInt(_Attribute) = EnumTimeTypes.Day_of_the_Week
                        Else
                            Return False
                        End If
                    Catch ex As Exception
                        Return False
                    End Try
                End If
        End Select
        Return False
    End Function

    Public Event OnIsValidateComplete(ByVal r As Errors)

    ''' <summary>
    ''' Funnels parameterless change notifications into the OnPropertyChange event.
    ''' </summary>
    Public Overrides Sub NotifyChange()
        RaiseEvent OnPropertyChange()
    End Sub

    ''' <summary>
    ''' Creates an object from the first child of the Key element, whose attributes name an assembly
    ''' file and a type. The new object then loads itself from that same element. Nothing is
    ''' returned when the Key element or the assembly attribute is missing.
    ''' </summary>
    Public Shared Function CreateObjectInstanceFromMappedAssemblyReference(ByVal Key As String, ByVal e As XElement) As Addin.InputBase
        Dim ai As SuperBaseAbstract = Nothing
        Dim inputnode As XElement = e.Element(Key)
        If inputnode IsNot Nothing Then
            Dim el As XElement = inputnode.FirstNode
            If el.Attribute("MappedAssemblyReferenceDLL") IsNot Nothing Then
                ai = SuperSubBaseAbstract.CreateObjectInstance(el.Attribute("MappedAssemblyReferenceDLL").Value, el.Attribute("MappedAssemblyReferenceTypeName").Value)
                If ai IsNot Nothing Then ai.Load(el)
            End If
        End If
        Return ai
    End Function
    ''' <summary>
    ''' Clear disposes and removes existing children before the base class reads the node's own
    ''' fields, so reloading never mixes old and new children. Each optional section sits in its own
    ''' Try, so one unreadable section leaves the rest loaded.
    ''' </summary>
    Public Overrides Sub Load(ByVal e As XElement)
        Clear()
        MyBase.Load(e)
        Try
            If e.Element("Quote") IsNot Nothing Then
                For Each el As XElement In e.Element("Quote").Elements
                    Quote.Load(el)
                Next
            End If
        Catch

        End Try

        Try

            If e.Element("Addin") IsNot Nothing Then
                Addin = SuperSubBaseAbstract.CreateObjectInstance("Addin", e)
            End If
        Catch
        End Try
        Try

            If e.Element("Input") IsNot Nothing Then
                Input = CreateObjectInstanceFromMappedAssemblyReference("Input", e)
            End If
        Catch
        End Try

        Try

            If e.Element("Formula") IsNot Nothing Then
                Formula = SuperSubBaseAbstract.CreateObjectInstance("Formula", e)
            End If
        Catch
        End Try
        Try
            If e.Element("News") IsNot Nothing Then
                For Each el As XElement In e.Element("News").Elements
                    News.Load(el)
                Next
            End If
        Catch
        End Try
        Try
            If e.Element("ScriptCode") IsNot Nothing Then
                For Each el As XElement In e.Element("ScriptCode").Elements
                    ScriptCode.Load(el)
                Next
            End If
        Catch
        End Try
        ' This check needs ConditionType, set by the base load, and Input, loaded above. Protected
        ' Box nodes read their children from the encrypted ConditionsEC section. If that section
        ' cannot be decrypted, the exception is swallowed and the node has no children.
        If ConditionType = EnumConditionTypes.Box AndAlso Input IsNot Nothing AndAlso TypeOf Input Is Addin.BoxInput AndAlso CType(Input, Addin.BoxInput).RequiresContentProtectionServices Then
            Try
                If e.Element("ConditionsEC") IsNot Nothing Then
                    Dim eTitan As XElement = ConditionTitan(e.Element("ConditionsEC"))
                    For Each md As XElement In eTitan.Elements
                        Me.Add(New MarketCondition(md))
                    Next
                End If

            Catch ex As Exception

            End Try
        Else
            ' Children normally come from the Conditions element. If it is missing, e.Element
            ' returns Nothing, the loop throws, and the catch then treats each direct child
            ' element of e as a condition.
            Try
                For Each md As XElement In e.Element("Conditions").Elements
                    Me.Add(New MarketCondition(md))
                Next
            Catch

                For Each md As XElement In e.Elements
                    Me.Add(New MarketCondition(md))
                Next

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Children are serialized first into a Conditions element, which is appended last. Folders
    ''' skip every type-specific payload. Quote, News and Formula payloads are written only for
    ''' their own types, script code only when present, and errors only when any exist.
    ''' </summary>
    Public Overrides Function Save() As XElement
        Dim E As XElement = MyBase.Save
        Dim elem As XElement
        Dim Econd As XElement = CreateNewByName("Conditions")
        For Each c In Items
            Econd.Add(c.Save)
        Next
        If Not IsFolder() Then
            Select Case ConditionType
                Case EnumConditionTypes.Quote
                    elem = CreateNewByName("Quote")
                    elem.Add(Quote.SaveMinimum)
                    E.Add(elem)
                Case EnumConditionTypes.News
                    elem = CreateNewByName("News")
                    elem.Add(News.Save)
                    E.Add(elem)
                Case EnumConditionTypes.Formula
                    elem = CreateNewByName("Formula")
                    elem.Add(Formula.Save)
                    E.Add(elem)
            End Select
            If ScriptCode.HasCode Then
                elem = CreateNewByName("ScriptCode")
                elem.Add(ScriptCode.Save)
                E.Add(elem)
            End If

            If Input IsNot Nothing Then
                elem = CreateNewByName("Input")
                elem.Add(Input.Save)
                E.Add(elem)
                ' For a protected Box the serialized children are replaced by a ConditionsEC
                ' element holding their encrypted text. Econd must already be filled before this
                ' point, since its string is what gets encrypted.
                If ConditionType = EnumConditionTypes.Box AndAlso TypeOf Input Is Addin.BoxInput AndAlso CType(Input, Addin.BoxInput).RequiresContentProtectionServices Then
                    Dim sBuffer As String = Econd.ToString
                    Econd = CreateNewByName("ConditionsEC")
                    Econd.Add(SaveTitan(sBuffer))
                End If
            End If
            If Me.Addin IsNot Nothing Then
                elem = CreateNewByName("Addin")
                elem.Add(Me.Addin.Save)
                E.Add(elem)
            End If
        End If
        If Me.Errors.Count > 0 Then
            Dim esub As XElement = CreateNewByName("Errors")
            For Each er In Me.Errors
                esub.Add(er.Save)
            Next
            E.Add(esub)
        End If

        E.Add(Econd)
        Return E
    End Function

    ''' <summary>
    ''' Encrypts the serialized children with the AES helper and stores the result in the EC
    ''' attribute of an ECNode element.
    ''' </summary>
    Private Function SaveTitan(ByVal s As String) As XElement

        Dim u As XElement = CreateNewByName("ECNode")
        SaveAttributeShared(u, "EC", Security.AESEncryption.EncryptText(s, "ENCRYPTION_KEY_PLACEHOLDER"))
        Return u
    End Function

#Region "Iron Equipment"

    ''' <summary>
    ''' Reverses SaveTitan by decrypting the EC attribute and parsing the text as XML. On any
    ''' failure it returns Nothing rather than throwing.
    ''' </summary>
    Private Function ConditionTitan(ByVal e As XElement) As XElement
        Try
            Return XDocument.Load(New System.IO.StringReader(Security.AESEncryption.DecryptText(LoadAttributeShared(e.Element("ECNode"), "EC", Nothing), "ENCRYPTION_KEY_PLACEHOLDER"))).FirstNode
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region

    Public Function IsTimeBased() As Boolean
        Return ConditionType = EnumConditionTypes.Time
    End Function

    Public Overrides Function IsValid() As Boolean
        Return IsValid(True)
    End Function

    ''' <summary>
    ''' Clears and rebuilds Errors. An Invalid action fails immediately without checking children.
    ''' Ignored and root system nodes skip their own checks but still validate children, unless the
    ''' action is Ignore_Current_And_Sub_Conditions. Type-specific checks run only when the basic
    ''' value checks found nothing.
    ''' </summary>
    Public Overloads Function IsValid(ByVal IncludeSubChildren As Boolean) As Boolean
        Errors.Clear()

        If ActionType = EnumActionTypes.Invalid Then Errors.Add("Strategy : Action type is set to force invalid.") : Return Not Errors.HasErrors
        If Not IgnoreMe() AndAlso Not IsRootSystemType Then


            ' Percentage_Valid needs at least one child. Time conditions are excused from the
            ' Value1 check because clock-based types use ValueDateStart and ValueDateEnd instead.
            If Me.ConditionType = EnumConditionTypes.Percentage_Valid Then
                If Items.Count = 0 Then
                    Errors.Add("Strategy : Requires valid child strategies.")
                End If
            ElseIf Not IsTimeBased() Then

                If Value1 = Nothing Then Errors.Add("Strategy : missing comparing value 1")
                If RequiresBothCompareValues() AndAlso Value2 = Nothing Then Errors.Add("Strategy : missing comparing value #2")
            End If
            If Errors.Count = 0 Then
                Select Case ConditionType
                    Case EnumConditionTypes.Strategy_Utility, EnumConditionTypes.Technical, EnumConditionTypes.Price_Level, EnumConditionTypes.Notification,
                                  EnumConditionTypes.Data_Mining, EnumConditionTypes.Signal, EnumConditionTypes.Candlestick_Pattern,
                                        EnumConditionTypes.Chart_Pattern, EnumConditionTypes.Box, EnumConditionTypes.Property_Extension
                        ' Input errors are copied with a "Strategy : <type>:" prefix, followed by
                        ' whatever the input's own validation of this condition returns.
                        If Input IsNot Nothing Then
                            If Not Input.IsValid Then Input.Errors.ForEach(AddressOf AddInputError)
                            Errors.Add(Input.Validate(Me))
                        End If
                    Case EnumConditionTypes.Time
                        Select Case _TimeType
                            Case EnumTimeTypes.Life_Span_In, EnumTimeTypes.From_First_Requested_In
                                Dim T As Decimal
                                If Not Decimal.TryParse(Value1, T) Then Errors.Add("Strategy : Value #1 is not valid")
                                If RequiresBothCompareValues() Then
                                    If Not Decimal.TryParse(Value2, T) Then Errors.Add("Strategy : Value #2 is not valid")

                                End If
                        End Select


                    Case MarketCondition.EnumConditionTypes.Script_garleDor__Obsolete
                        If Not ScriptCode.IsValid Then
                            Me.ScriptCode.Errors.ForEach(AddressOf AddScriptError)
                        End If

                    Case MarketCondition.EnumConditionTypes.Quote
                        If Not Quote.IsValid Then
                            Me.Quote.Errors.ForEach(AddressOf AddQuoteError)

                        End If
                    Case EnumConditionTypes.News
                        ' "-" and an empty GUID both mean no news source has been chosen. Rank
                        ' values must parse as numbers and fall inside the source's rank range.
                        If News.ItemGUID = "-" OrElse News.ItemGUID = Nothing Then Errors.Add("Strategy : Requires valid news source.")
                        Dim T As Decimal
                        If Decimal.TryParse(Value1, T) Then
                            If Not News.InRankRange(Value1) Then Errors.Add("Strategy : Value #1 is out of range")
                        Else
                            Errors.Add("Strategy : Value #1 is not valid")
                        End If
                        If RequiresBothCompareValues() Then
                            If Decimal.TryParse(Value2, T) Then
                                If Not News.InRankRange(Value2) Then Errors.Add("Strategy : Value #2 is out of range")
                            Else
                                Errors.Add("Strategy : Value #2 is not valid")
                            End If
                        End If
                End Select
            End If


        End If

        ' Each failing child's errors are merged into this node's list, so the root's Errors
        ' reports problems from the whole validated subtree.
        If Not ActionType = EnumActionTypes.Ignore_Current_And_Sub_Conditions AndAlso IncludeSubChildren Then
            Items.ToList.ForEach(Sub(c)
                                     If Not c.IsValid(IncludeSubChildren) Then
                                         Errors.Add(c.Errors)
                                     End If
                                 End Sub)
        End If


        Try

            ' Listeners receive the final error list; their exceptions are swallowed so validation
            ' still returns a result.
            RaiseEvent OnIsValidateComplete(Errors)
        Catch
        End Try


        Return Not Errors.HasErrors
    End Function

    ''' <summary>
    ''' Follows Parent links upward and returns the topmost ancestor, which is Me when the node has
    ''' no parent.
    ''' </summary>
    Public Function GetRoot() As MarketCondition
        Dim Current As MarketCondition = Me
        Do Until Current Is Nothing
            If Current.Parent Is Nothing Then
                Return Current
            End If
            Current = Current.Parent
        Loop
        Return Nothing
    End Function


    ''' <summary>
    ''' Depth-first search over several roots that returns the first node whose input matches e as a
    ''' direct module.
    ''' </summary>
    Public Function FindModule(ByVal e As Addin.InputBase, ByVal items As IEnumerable(Of MarketCondition)) As MarketCondition
        Dim m As MarketCondition
        For Each owner As MarketCondition In items
            m = FindModule(e, owner)
            If m IsNot Nothing Then
                Return m
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' IModuleBehavior used for implicit interface calls
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="m"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindModule(ByVal e As Addin.InputBase, ByVal m As MarketCondition) As MarketCondition
        ' Pre-order: this node is tested before its children, so an ancestor match hides any
        ' matching descendant.
        If m.Input IsNot Nothing AndAlso TypeOf m.Input Is Interfaces.IDirectModuleBehaviorForAddin AndAlso (CType(e, Interfaces.IDirectModuleBehaviorForAddin)).IsModuleMatch(m.Input) Then
            Return m
        End If

        For Each owner As MarketCondition In m.Items
            Dim Found As MarketCondition = FindModule(e, owner)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    Public Function FindModuleByName(ByVal e As Order, ByVal items As IEnumerable(Of MarketCondition), ByVal ModuleName As String) As MarketCondition
        Dim m As MarketCondition
        For Each owner As MarketCondition In items
            m = FindModuleByName(e, owner, ModuleName)
            If m IsNot Nothing Then
                Return m
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Based on implicit interface calls
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="m"></param>
    ''' <param name="ModuleName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindModuleByName(ByVal e As Order, ByVal m As MarketCondition, ByVal ModuleName As String) As MarketCondition
        ' A node matches by name only when its input is marked as a module target and accepts
        ' ModuleName as its key; the order argument e is passed along but not consulted.
        If Not m.Input Is Nothing AndAlso TypeOf m.Input Is Interfaces.IDirectModuleBehaviorForAddin AndAlso CType(m.Input, Interfaces.IDirectModuleBehaviorForAddin).IsModuleTarget AndAlso CType(m.Input, Interfaces.IDirectModuleBehaviorForAddin).IsModuleMatchByKey(ModuleName) Then
            Return m
        End If

        For Each owner As MarketCondition In m.Items
            Dim Found As MarketCondition = FindModuleByName(e, owner, ModuleName)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the node with the given GUID and returns its input. If that node has no input the
    ''' result is Nothing, and the parent's loop then keeps searching later siblings.
    ''' </summary>
    Public Function FindAddinInput(ByVal iGuid As String) As Addin.InputBase
        If CommonShared.StringEquals(ItemGUID, iGuid) Then
            Return Input
        End If
        For Each owner As MarketCondition In Items
            Dim Found As Addin.InputBase = owner.FindAddinInput(iGuid)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same GUID search as FindAddinInput, but returns the node itself.
    ''' </summary>
    Public Function FindAddin(ByVal iGuid As String) As MarketCondition
        If CommonShared.StringEquals(ItemGUID, iGuid) Then
            Return Me
        End If
        For Each owner As MarketCondition In Items
            Dim Found As MarketCondition = owner.FindAddin(iGuid)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    Private Function FindAddinGuid(ByVal reference As Data.PropertyMappingReference) As Boolean
        Return ItemGUID = reference.ItemGUID
    End Function

    ''' <summary>
    ''' Trailing-stop names first lose "trail_" and keep only their first segment, e.g. trail_ask_x
    ''' becomes ask. Names mentioning ask, bid or mid map to those fields; anything else maps to
    ''' "lastTrade".
    ''' </summary>
    Public Shared Function ConvertToQuoteAttribute(ByVal e As OrderBase.EnumTriggerType) As String
        Dim sBuffer As String = e.ToString.ToLower
        If sBuffer.Contains("trail") Then sBuffer = sBuffer.Replace("trail_", "").Split("_")(0)
        If sBuffer.Contains("ask") Then Return "ask"
        If sBuffer.Contains("bid") Then Return "bid"
        If sBuffer.Contains("mid") Then Return "mid"
        Return "lastTrade"
    End Function

    ''' <summary>
    ''' Counts non-ignored nodes in the subtree. A disabled node is not counted but its children
    ''' still are, unless its action hides them. For example, an enabled node with enabled child A
    ''' and disabled child B that has one enabled child gives 1 + 1 + 0 + 1 = 3.
    ''' </summary>
    Public Function RealCount() As Integer
        Return If(IgnoreMe, 0, 1) + RealChildrenCount()
    End Function
    Public Function RealChildrenCount() As Integer
        If IgnoreChildren() Then Return 0
        Return Items.Sum(Function(c) c.RealCount)
    End Function


    ''' <summary>
    ''' Counts only direct children; IsReal returns 1 or 0, which Where treats as True or False.
    ''' </summary>
    Public Function RealChildrenCountNoDeep() As Integer
        If IgnoreChildren() Then Return 0
        Return Items.Where(Function(c) c.IsReal).ToList.Count
    End Function

    Public Function IsReal() As Integer
        If Not IgnoreMe() Then Return 1
        Return 0
    End Function

    Public Function IsFolder() As Boolean
        Return _ConditionType = Abstracts.MarketCondition.EnumConditionTypes.Folder
    End Function

    Public Function IsReference() As Boolean
        Return _ConditionType = Abstracts.MarketCondition.EnumConditionTypes.Strategy_Link
    End Function

    ''' <summary>
    ''' Aligns StrategyLinkModified with the file's last write time, which the OnlyIfRequired reload
    ''' path compares against.
    ''' </summary>
    Public Sub UpdateStrategyLinkModifed()
        If Not StrategyLinkLocation = Nothing AndAlso IO.File.Exists(StrategyLinkLocation) Then
            StrategyLinkModified = New IO.FileInfo(StrategyLinkLocation).LastWriteTime
        End If
    End Sub

    ''' <summary>
    ''' Set after the first UpdateStrategyLinkOnceOnlyIfRequired call, so later calls on this
    ''' instance do not reload the link.
    ''' </summary>
    Private _LinkLoadOnce As Boolean
    Public Sub NotifyStrategyLinkChanged()
        RaiseEvent OnStrategyLinkChanged()
    End Sub

    ''' <summary>
    ''' Publishing requires a location and a file already present there; PublishLinkLocationExist
    ''' checks only the file.
    ''' </summary>
    Public Function CanPublishStrategyLink() As Boolean

        If Me.StrategyLinkLocation = Nothing Then Return False
        Return IO.File.Exists(Me.StrategyLinkLocation)

    End Function

    Public Function PublishLinkLocationExist() As Boolean

        Return IO.File.Exists(StrategyLinkLocation)

    End Function

    Public Sub UpdateStrategyLink()
        LoadStrategyLink()
    End Sub

    Public Sub UpdateStrategyLinkOnceOnlyIfRequired()
        If _LinkLoadOnce Then Return
        LoadStrategyLink(True)
        _LinkLoadOnce = True
    End Sub

    ''' <summary>
    ''' Refreshes this node and then recurses. Loaded link content has its own links turned into
    ''' folders, so the recursion does not chase links inside linked strategies.
    ''' </summary>
    Public Sub UpdateStrategyLinks()
        UpdateStrategyLink()
        For Each owner In Items
            owner.UpdateStrategyLinks()
        Next
    End Sub

    ''' <summary>
    ''' Turns every link in the subtree into a plain folder and forgets its location, so the content
    ''' stays but is no longer reloaded or published.
    ''' </summary>
    Public Sub ConvertStrategyLinksToFolder()
        If ConditionType = EnumConditionTypes.Strategy_Link Then
            ConditionType = EnumConditionTypes.Folder
            StrategyLinkLocation = Nothing
        End If
        For Each owner In Items
            owner.ConvertStrategyLinksToFolder()
        Next
    End Sub

    Public Sub LoadStrategyLink()
        LoadStrategyLink(False)
    End Sub

    ''' <summary>
    ''' Replaces the children with the linked strategy. Nested links in it become folders first. A
    ''' root system strategy contributes its children directly; otherwise the whole strategy becomes
    ''' the single child.
    ''' </summary>
    Private Sub TransferStrategyLinkInMemory(ByVal mLink As MarketCondition)
        Clear()
        mLink.ConvertStrategyLinksToFolder()
        If mLink.IsRootSystemType Then
            For Each Md As MarketCondition In mLink.Items
                Add(Md)
            Next
        Else
            Add(mLink)
        End If

        StrategyLinkModified = Now
    End Sub

    ''' <summary>
    ''' Cache hit: the cached copy is adopted only when its stamp differs from this node's, and the
    ''' cache entry then receives this node's new stamp so the two match. Cache miss: the file is
    ''' read, with OnlyIfRequired skipping files whose write time equals the stored one. The node
    ''' then takes a copy, the cache gets a separate copy, and failures are swallowed.
    ''' </summary>
    Public Sub LoadStrategyLink(ByVal OnlyIfRequired As Boolean)
        If ConditionType = EnumConditionTypes.Strategy_Link AndAlso StrategyLinkLocation <> Nothing Then
            If Global.A.StrategyCache.Exist(StrategyLinkLocation) Then
                If Not StrategyLinkModified = Global.A.StrategyCache.Strategies(StrategyLinkLocation).StrategyLinkModified Then
                    TransferStrategyLinkInMemory(CType(Global.A.StrategyCache.Strategies(StrategyLinkLocation).Copy, MarketCondition))
                    Global.A.StrategyCache.Strategies(StrategyLinkLocation).StrategyLinkModified = StrategyLinkModified
                End If
            ElseIf IO.File.Exists(StrategyLinkLocation) Then
                Dim LastModifiedRequirement As Boolean = True
                If OnlyIfRequired Then
                    LastModifiedRequirement = Not StrategyLinkModified = New IO.FileInfo(StrategyLinkLocation).LastWriteTime
                End If
                If LastModifiedRequirement Then
                    Try
                        Dim Loaded As New MarketCondition
                        Loaded.LoadFromXMLPart(IO.File.ReadAllText(StrategyLinkLocation))
                        Loaded.StrategyLinkModified = Now
                        TransferStrategyLinkInMemory(CType(Loaded.Copy, MarketCondition))
                        Global.A.StrategyCache.Strategies(StrategyLinkLocation) = CType(Loaded.Copy, MarketCondition)
                        ' The stamp first follows the loaded copy and is then replaced by the
                        ' file's write time, which the OnlyIfRequired path compares later.
                        StrategyLinkModified = Loaded.StrategyLinkModified
                        UpdateStrategyLinkModifed()
                    Catch
                    End Try
                End If

            End If

        End If

    End Sub

    Public Function GetSaveDialogFilter() As System.Collections.Generic.List(Of DialogFilter) Implements Interfaces.ISaveDialogFilter.GetSaveDialogFilter
        Return New System.Collections.Generic.List(Of DialogFilter) From {
                   New DialogFilter("*.Strategy", "garleDor Strategy")}
    End Function
    Public Function GetOpenDialogFilter() As System.Collections.Generic.List(Of DialogFilter) Implements Interfaces.IOpenDialogFilter.GetOpenDialogFilter
        Return New System.Collections.Generic.List(Of DialogFilter) From {
                   New DialogFilter("*.Strategy;*.MarketCondition", "All garleDor Strategy Files"),
                   New DialogFilter("*.Strategy", "garleDor Strategy"),
                   New DialogFilter("*.MarketCondition", "garleDor Strategy")
               }

    End Function

    ''' <summary>
    ''' Publishes this node to its own link location, but only when a file already exists there.
    ''' </summary>
    Public Function PublishStrategyLink() As Boolean
        If CanPublishStrategyLink() Then
            Return PublishStrategyLink(Me)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes a copy of Source as a root system folder with no link location, replacing any
    ''' existing file. The cache is refreshed with a further copy carrying the same stamp. Any
    ''' failure returns False.
    ''' </summary>
    Public Function PublishStrategyLink(ByVal Source As MarketCondition) As Boolean
        Try
            Dim m As MarketCondition = CType(Source.Copy(), MarketCondition)
            m.ConditionType = EnumConditionTypes.Folder
            m.IsRootSystemType = True
            m.StrategyLinkLocation = Nothing
            m.StrategyLinkModified = Now
            If IO.File.Exists(Source.StrategyLinkLocation) Then
                IO.File.Delete(Source.StrategyLinkLocation)
            End If
            IO.File.WriteAllText(Source.StrategyLinkLocation, m.Save.ToString)
            Global.A.StrategyCache.Strategies(Source.StrategyLinkLocation) = CType(m.Copy(), MarketCondition)
            Global.A.StrategyCache.Strategies(Source.StrategyLinkLocation).StrategyLinkModified = m.StrategyLinkModified
            Return True
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Converts the attribute number to a signal type, returning Neutral when the conversion fails.
    ''' </summary>
    Public Function AttributeAsSignalType() As Addin.SignalOutputItem.EnumSignalTypeWithAny

        Try
            Return CInt(Attribute)
        Catch ex As Exception
            Return garleDor.Addin.SignalOutputItem.EnumSignalTypeWithAny.Neutral

        End Try

    End Function

    ''' <summary>
    ''' Same conversion for time types, falling back to Buy_Signal_Life_Span_In when it fails.
    ''' </summary>
    Public Function AttributeAsTimeTypesForBuySellType() As EnumTimeTypes

        Try
            Return CInt(Attribute)
        Catch ex As Exception
            Return EnumTimeTypes.Buy_Signal_Life_Span_In

        End Try

    End Function

    ''' <summary>
    ''' Unit for life-span values; Value1 and Value2 are converted from this unit to minutes before
    ''' comparison.
    ''' </summary>
    Private _Signal_Life_Units As CommonShared.EnumTimeUnits
    Public Property Signal_Life_Units() As CommonShared.EnumTimeUnits
        Get
            Return _Signal_Life_Units
        End Get
        Set(ByVal value As CommonShared.EnumTimeUnits)
            _Signal_Life_Units = value
            NotifyChange("Signal_Life_Units")
        End Set
    End Property

#Region "Report  MarketCondition"
    ''' <summary>
    ''' Set by Add and cleared by Dispose; GetRoot walks it upward.
    ''' </summary>
    Private _Parent As MarketCondition
    Public Property Parent() As MarketCondition
        Get
            Return _Parent
        End Get
        Set(ByVal value As MarketCondition)
            _Parent = value
        End Set
    End Property

    ''' <summary>
    ''' Detects a link nested under another link to the same file. TempParent pointers are built
    ''' over the subtree rooted here, searched, and then cleared, so the Parent links are never
    ''' used.
    ''' </summary>
    Public Function HasReciprocalLinks() As Boolean
        ResetDrill(Me)
        Dim RecipsFound As Boolean
        HasReciprocalLinksDrill(RecipsFound)
        ResetDrillClear()
        Return RecipsFound
    End Function

    ''' <summary>
    ''' Only nodes with a temporary parent are tested; the search stops at the first reciprocal link
    ''' found.
    ''' </summary>
    Friend Sub HasReciprocalLinksDrill(ByRef RecipFound As Boolean)
        If TempParent Is Nothing = False Then
            UpwardTestForRecips(Me, RecipFound)
            If RecipFound Then Return
        End If
        For Each Child In Items
            Child.HasReciprocalLinksDrill(RecipFound)
            If RecipFound Then Return
        Next

    End Sub

    ''' <summary>
    ''' Walks up the temporary parent chain from the tested node, skipping the node itself, and
    ''' compares link locations with each ancestor. For example, a link to A inside a folder under
    ''' another link to A is found.
    ''' </summary>
    Friend Sub UpwardTestForRecips(ByVal CurrentTest As MarketCondition, ByRef RecipFound As Boolean)

        If Not Me Is CurrentTest Then
            If IsSameLinkLocation(CurrentTest) Then
                RecipFound = True
                Return
            End If
        End If

        If TempParent Is Nothing = False Then
            TempParent.UpwardTestForRecips(CurrentTest, RecipFound)
        End If


    End Sub

    ''' <summary>
    ''' Temporary upward link valid only during HasReciprocalLinks; ResetDrill sets it and
    ''' ResetDrillClear removes it.
    ''' </summary>
    Friend TempParent As MarketCondition

    ''' <summary>
    ''' The node passed as e becomes this node's temporary parent unless it is the node itself. That
    ''' makes the starting node the root, and each child receives its parent through
    ''' ResetDrillChild.
    ''' </summary>
    Private Sub ResetDrill(ByVal e As MarketCondition)
        TempParent = Nothing

        If Not Me Is e Then
            TempParent = e
        End If

        Items.ToList.ForEach(AddressOf ResetDrillChild)
    End Sub

    Private Sub ResetDrillClear()
        TempParent = Nothing
        Items.ToList.ForEach(Sub(o) o.ResetDrillClear())
    End Sub

    ''' <summary>
    ''' Also clears the location of any node that is not a link, a side effect. Two links match only
    ''' when both locations are set and equal.
    ''' </summary>
    Friend Function IsSameLinkLocation(ByVal e As MarketCondition) As Boolean
        If Not ConditionType = EnumConditionTypes.Strategy_Link Then
            StrategyLinkLocation = Nothing
        End If
        If Not e.ConditionType = EnumConditionTypes.Strategy_Link OrElse Not Me.ConditionType = EnumConditionTypes.Strategy_Link Then Return False
        If e.StrategyLinkLocation = Nothing OrElse Me.StrategyLinkLocation = Nothing Then Return False
        Return e.StrategyLinkLocation = Me.StrategyLinkLocation
    End Function
#End Region

    ''' <summary>
    ''' Prunes disabled nodes throughout the tree and descends only into enabled ones. A disabled
    ''' node's children are cleared and the node is marked. Marked nodes are removed after the loop,
    ''' through a snapshot list, because removing items during For Each would break the enumeration.
    ''' </summary>
    Public Shared Sub DropDisabledConditions(ByVal e As IList(Of MarketCondition))
        If e IsNot Nothing Then
            Dim bRemovedLineItems As Boolean
            For Each c In e
                If c.IsEnabled Then
                    DropDisabledConditions(c.Items)
                Else
                    bRemovedLineItems = True
                    c.Items.Clear()
                    c.MarkForRemoval()
                End If
            Next
            If bRemovedLineItems Then
                e.ToList.Where(Function(c) c.MarkedForRemoval).ToList.ForEach(Sub(k) e.Remove(k))
            End If

        End If

    End Sub

    ''' <summary>
    ''' True when any direct child has a link location at all. Otherwise it checks the whole subtree
    ''' for a Strategy_Link that has a location and is set to publish on exit.
    ''' </summary>
    Public Function RequiresAutoPublishing() As Boolean
        For Each c In Items
            If c.SourceAvailable Then Return True
            If RequiresAutoPublishing(c) Then Return True
        Next
        Return False
    End Function

    Public Function RequiresAutoPublishing(ByVal e As MarketCondition) As Boolean
        If e.ConditionType = EnumConditionTypes.Strategy_Link AndAlso e.SourceAvailable AndAlso e.StrategyLinkPublishOnExit Then Return True
        For Each c In e.Items
            If RequiresAutoPublishing(c) Then Return True
        Next
        Return False
    End Function

    Private Function SourceAvailable() As Boolean
        Return Not StrategyLinkLocation = Nothing
    End Function

    Public Function CanChangeBehavior() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' The check-until-valid and sub-conditions-once-valid behaviors are refused for
    ''' Percentage_Valid and Folder nodes; all other combinations are allowed.
    ''' </summary>
    Public Function CanApplyBehavior(ByVal v As EnumValidationBehavior) As Boolean
        Select Case v
            Case EnumValidationBehavior.Check_Sub_Conditions_Once_Valid, _
                EnumValidationBehavior.Check_Until_Valid_Then_Pass_Through, _
                EnumValidationBehavior.Check_Until_Valid_Then_Disable

                Select Case _ConditionType
                    Case EnumConditionTypes.Percentage_Valid, _
                        EnumConditionTypes.Folder : Return False
                End Select

        End Select
        Return True
    End Function

    ''' <summary>
    ''' Disables every other node in the collection except those using the Not operator, which stay
    ''' active.
    ''' </summary>
    Private Sub DisableSiblingsIfConfigured(ByVal e As ObjectModel.ObservableCollection(Of MarketCondition))
        If e Is Nothing Then Return

        For Each r In e
            If Not r Is Me Then
                If Not r.BooleanOperator = CommonShared.EnumBooleanOperatorTypes.Not Then
                    r.IsEnabled = False
                End If
            End If
        Next

    End Sub

#Region "   Disposing"
    Private disposedValue As Boolean

    ''' <summary>
    ''' Runs once: after the first call disposedValue blocks repeated work. It detaches the node
    ''' from its parent and disposes each child; the children stay in Items.
    ''' </summary>
    Protected Sub Dispose(ByVal disposing As Boolean)
        If disposedValue = False Then
            If disposing Then
                Parent = Nothing
                ClearInternal()
            End If

        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub


    ''' <summary>
    ''' Parent is set before insertion, so observers of Items already see the child's Parent.
    ''' </summary>
    Public Sub Add(ByVal c As MarketCondition)
        c.Parent = Me
        Items.Add(c)


    End Sub
    ''' <summary>
    ''' Disposes every child before removing them, which also detaches each from this node.
    ''' </summary>
    Public Sub Clear()
        ClearInternal()
        Items.Clear()
    End Sub

    Private Sub ClearInternal()
        For Each c In Items
            c.Dispose()
        Next
    End Sub

#End Region


#Region "   Addin"
    ''' <summary>
    ''' Input errors include the condition type so a message can be traced to its kind of condition.
    ''' </summary>
    Private Sub AddInputError(ByVal item As ErrorsItems)
        Errors.Add("Strategy : " & ConditionType.ToString & ":" & item.Problem)
    End Sub
    Private Sub AddScriptError(ByVal item As ErrorsItems)
        Errors.Add("Strategy : " & item.Problem)
    End Sub
    Private Sub AddQuoteError(ByVal item As ErrorsItems)
        Errors.Add("Strategy : " & item.Problem)
    End Sub
    ''' <summary>
    ''' Passes this node as the temporary parent while ResetDrill recurses through Items.
    ''' </summary>
    Private Sub ResetDrillChild(ByVal child As MarketCondition)
        child.ResetDrill(Me)
    End Sub
#End Region

    ''' <summary>
    ''' ActionType values: Ignore makes ApplyFinalRules always pass,
    ''' Ignore_Current_And_Sub_Conditions also hides the children, and Invalid inverts the evaluated
    ''' outcome.
    ''' </summary>
    Public Enum EnumActionTypes As Integer
        Valid = 0
        Ignore = 1
        Ignore_Current_And_Sub_Conditions = 2
        Invalid = 4
    End Enum

    Public Enum EnumCodeType As Integer
        NoneSet = 0
        CS = 1
        VB = 2
    End Enum

    ''' <summary>
    ''' Root blocks deletion through CanDelete. ConditionRule and ConditionRuleRoot mark custom
    ''' conditions.
    ''' </summary>
    Public Enum EnumConditionGroup As Integer
        na = 0
        Root = 1
        [Global] = 2
        Custom = 3
        ConditionRuleRoot = 4
        ConditionRule = 5
    End Enum

    ''' <summary>
    ''' Values are explicit and out of declaration order. Code compares against these names, so the
    ''' numbers stay tied to their names even when members are reordered.
    ''' </summary>
    Public Enum EnumConditionTypes As Integer
        Quote = 0
        Quote_From_Order = 1
        Quote_Signal = 9
        Time = 2
        News = 3
        Data_Mining = 7
        Signal = 10
        Technical = 11
        Candlestick_Pattern = 12
        Chart_Pattern = 14
        Notification = 13
        Financial_Model_Solution = 15
        Scripting = 200
        Script_garleDor__Obsolete = 20
        Formula = 21
        Percentage_Valid = 22
        Price_Level = 70
        Strategy_Utility = 97
        Strategy_Link = 98
        Folder = 99
        Box = 100
        Property_Extension = 110
    End Enum

    Public Enum EnumFormulaAttributeType As Integer
        Formula_Value = 0
    End Enum

    Public Enum EnumGlobalTypesApply As Integer
        Always = 0
        When_Entering_Trades = 1
        When_Exiting_Trades = 2
    End Enum

    Public Enum EnumGroupType As Integer
        User_Created_Order_Leg = 0
        User_Created_Order_Cancellation = 1
        Order_Price_Condition = 2
    End Enum

    Public Enum EnumOrderTypes As Integer
        Exist_In_Order_list = 0
        Not_Exist_In_Order_list = 1
    End Enum

    Public Enum EnumProbabilityAttributeType As Integer
        Probability_Value = 0
    End Enum

    Public Enum EnumReferenceAttributeType As Integer
        Reference_Value = 0
    End Enum

    Public Enum EnumTechnicalAttributeType As Integer
        Technical_Value = 0
    End Enum

    ''' <summary>
    ''' Attribute holds these values as numeric text, converted with CInt. Names ending in "_In"
    ''' measure a span in Signal_Life_Units and get the unit name appended in titles.
    ''' </summary>
    Public Enum EnumTimeTypes As Integer
        Time_of_Day = 0
        Date_and_Time = 1
        Day_of_the_Week = 5
        Life_Span_In = 2
        From_First_Requested_In = 6
        Buy_Signal_Life_Span_In = 3
        Sell_Signal_Life_Span_In = 4
        Any_Signal_Life_Span_In = 9
        Last_Signal_is_Buy = 7
        Last_Signal_is_Sell = 8
        Last_Signal_is_Any = 10
    End Enum

    ''' <summary>
    ''' Attributes of signal conditions that name no time type.
    ''' </summary>
    Public Enum EnumSignalTypes As Integer
        ''' <summary>
        ''' Attribute values that mark the data-mining and box kinds of signal; titles give them no
        ''' comparison text and no verb.
        ''' </summary>
        Data_Mining_Type = 11
        Box_Open_or_Close_Type = 12
    End Enum

    Public Enum EnumTimeZoneType As Integer
        Use_Local_Time = 1
        Use_Specific_Timezone = 2
    End Enum

    ''' <summary>
    ''' Check_Every_Time evaluates normally. The two check-until-valid behaviors switch the node to
    ''' Ignore or disable it after the first pass. Check_Sub_Conditions_Once_Valid walks children
    ''' only after this node passes. The last value hides children until valid and then disables the
    ''' siblings.
    ''' </summary>
    Public Enum EnumValidationBehavior As Integer
        Check_Every_Time = 0
        Check_Until_Valid_Then_Disable = 11
        Check_Until_Valid_Then_Pass_Through = 10
        Check_Sub_Conditions_Once_Valid = 20
        Ignore_Children_Til_Valid_Then_Disable_Siblings = 30
    End Enum
End Class
End Namespace
