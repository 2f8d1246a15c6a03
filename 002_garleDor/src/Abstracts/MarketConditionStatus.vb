' Defines the result, error and settings types for market-condition evaluation, news-keyword
' ranking and order callbacks. MarketConditionStatus collects ErrorsItems in an Errors list and
' records which boolean operator the last error was added under, so callers can ask whether a
' failure matters under And, Or or Not logic. Each NewsSource owns a list of KeyWord objects, and
' each KeyWord's RankText turns a match in article text into a signed weight. NewsSourceNavigation
' builds a folder tree over sources. NewsSource and NewsSourceNavigation save and load their
' children as an Items or Keywords XML child element.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices
Imports CommonShared
Imports garleDor.Addin
Imports garleDor.Response
Namespace Abstracts
<Serializable(), ClassInterface(ClassInterfaceType.AutoDual), ComVisible(True)>
Public NotInheritable Class MarketConditionStatus : Inherits BasicResponse
  ''' <summary>
  ''' Holds the operator passed to the most recent AddError call, so the last added error decides
  ''' which Has_*_Error check reports true.
  ''' </summary>
  Public ErrorType As EnumBooleanOperatorTypes
  Private _DataResult As OutputTechnicalBase
  Private _IgnoreProcessing As Boolean
  Public Property DataResult() As OutputTechnicalBase
    Get
      Return _DataResult
    End Get
    Set(ByVal value As OutputTechnicalBase)
      _DataResult = value
    End Set
  End Property

  Public Property IgnoreProcessing() As Boolean
    Get
      Return _IgnoreProcessing
    End Get
    Set(ByVal value As Boolean)
      _IgnoreProcessing = value
    End Set
  End Property

  Public Function Has_Not_Error() As Boolean
    Return ErrorType = EnumBooleanOperatorTypes.Not AndAlso Errors.HasErrors
  End Function

  Public Function Has_And_Error() As Boolean
    ' An unset ErrorType (the enum's zero value) counts the same as And_Also here, so errors added
    ' without an operator are treated as And failures.
    Return (ErrorType = Nothing OrElse ErrorType = EnumBooleanOperatorTypes.And_Also) AndAlso Errors.HasErrors
  End Function

  Public Function Has_Or_Error() As Boolean
    Return (ErrorType = EnumBooleanOperatorTypes.Or OrElse ErrorType = EnumBooleanOperatorTypes.Or_Else) AndAlso Errors.HasErrors
  End Function

  Public Function Valid() As Boolean
    Return Not HasErrors()
  End Function

  Public Overrides Sub ClearErrors()
    MyBase.ClearErrors()
    ' Resets the operator to And along with the base error list, so a cleared status starts from
    ' And semantics.
    ErrorType = EnumBooleanOperatorTypes.And
  End Sub

  Public Overloads Sub AddError(ByVal e As EnumBooleanOperatorTypes, ByVal r As Errors)
    Errors.Add(r)
    ErrorType = e
  End Sub


  Public Overloads Sub AddError(ByVal e As EnumBooleanOperatorTypes, ByVal r As String)
    ErrorType = e
    Errors.Add(r)
  End Sub
End Class
<Serializable(), ClassInterface(ClassInterfaceType.AutoDual), ComVisible(True)>
Public NotInheritable Class Errors : Inherits List(Of ErrorsItems)

  Public Overloads Sub Add(ByVal e As String)
    MyBase.Add(New ErrorsItems(e))
  End Sub
  Public Overloads Sub Add(ByVal e As String, ByVal category As String)
    MyBase.Add(New ErrorsItems(e, category))
  End Sub
  Public Overloads Sub Add(ByVal e As ErrorsItems)
    MyBase.Add(e)
  End Sub
  Public Overloads Sub Add(ByVal e As Exception)
    Add(e.Message)
  End Sub

  Public Overloads Sub Add(ByVal e As List(Of ErrorsItems))
    ' Null or empty lists are ignored, so callers can pass an unfilled result without checking it
    ' first.
    If e Is Nothing OrElse e.Count = 0 Then Exit Sub
    AddRange(e)
  End Sub

  Public Function HasErrors() As Boolean
    Return Count > 0
  End Function

  Public Sub ApplyCategory(ByVal e As String)
    ' Overwrites the category on every item already in the list, including items that had their
    ' own category.
    ForEach(Sub(s) s.Category = e)
  End Sub

End Class

<Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class ErrorsItems : Inherits SuperSubBaseAbstract
  ''' <summary>
  ''' Copies only Category and Problem; Created gets its own value from the field initializer, so
  ''' the copy is stamped when it is built, not when the source was.
  ''' </summary>
  Public Sub New(ByVal e As ErrorsItems)
    Category = e.Category
    Problem = e.Problem
  End Sub
  Public Sub New(ByVal iProblem As String, ByVal iCategory As String)
    Problem = iProblem
    Category = iCategory
  End Sub
  Public Sub New(ByVal iProblem As String)
    _Problem = iProblem
  End Sub
  Public Sub New()

  End Sub

  ''' <summary>
  ''' Runs in every constructor, so each item records when it was built.
  ''' </summary>
  Public Created As Date = Now
  Private _Category As String

  Public Property Category() As String
    Get
      Return _Category
    End Get
    Set(ByVal value As String)
      _Category = value
    End Set
  End Property

  Private _Problem As String

  Public Property Problem() As String
    Get
      Return _Problem
    End Get
    Set(ByVal value As String)
      _Problem = value
    End Set
  End Property

End Class

<Serializable()> _
<ComVisible(True), Bindable(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public NotInheritable Class KeyWord : Inherits BaseAbstract
  Public Sub New()
  End Sub

  Public Sub New(ByVal e As XElement)
    Load(e)
  End Sub

  Private _Found As Integer
  Private _ErrorInSearch As String

  ''' <summary>
  ''' New keywords start enabled, bullish, headline-only and at full weight 100, so a keyword with
  ''' only its text filled in ranks at +100.
  ''' </summary>
  Private _Enabled As Boolean = True
  <Display(Name:="On")> _
  Public Property Enabled() As Boolean
    Get
      Return _Enabled
    End Get
    Set(ByVal Value As Boolean)
      _Enabled = Value
      NotifyChange("Enabled")
    End Set
  End Property

  Private _KeyWordStatement As String
  <Display(Name:="Keywords", Description:=" template text to be replaced by a symbol.")>
  Public Property KeyWordStatement() As String
    Get
      Return _KeyWordStatement
    End Get
    Set(ByVal Value As String)
      _KeyWordStatement = Value
    End Set
  End Property
  Private _Weight As Integer = 100
  <Range(1, 100)>
  Public Property Weight() As Integer
    Get
      Return _Weight
    End Get
    Set(ByVal Value As Integer)
      _Weight = Value
    End Set
  End Property

  Private _BullishOrBearish As Boolean = True
  <Display(Name:="Bullish")>
  Public Property BullishOrBearish() As Boolean
    Get
      Return _BullishOrBearish
    End Get
    Set(ByVal Value As Boolean)
      _BullishOrBearish = Value
    End Set
  End Property

  Private _ArticleDaysOld As Integer
  <Display(Name:="Days Old")>
  <Range(0, 365)>
  Public Property ArticleDaysOld() As Integer
    Get
      Return _ArticleDaysOld
    End Get
    Set(ByVal Value As Integer)
      _ArticleDaysOld = Value
    End Set
  End Property

  Private _RankHeadlineOnly As Boolean = True
  <Display(Name:="Titles Only")>
  Public Property RankHeadlineOnly() As Boolean
    Get
      Return _RankHeadlineOnly
    End Get
    Set(ByVal Value As Boolean)
      _RankHeadlineOnly = Value
    End Set
  End Property
  <Display(Name:="Found", AutoGenerateField:=False)>
  Public Property Found() As Integer
    Get
      Return _Found
    End Get
    Set(ByVal Value As Integer)
      _Found = Value
      NotifyChange("Found")
    End Set
  End Property
  <Display(Name:="Keyword Errors")>
  Public Property ErrorInSearch() As String
    Get
      Return _ErrorInSearch
    End Get
    Set(ByVal Value As String)
      _ErrorInSearch = Value
      NotifyChange("ErrorInSearch")
    End Set
  End Property

  Public Function HasKeyWordStatement() As Boolean
    ' In Visual Basic, comparing a string to Nothing treats Nothing as an empty string, so this is
    ' False for both null and "".
    Return KeyWordStatement <> Nothing
  End Function

  Public Function IsRankable() As Boolean
    ' Weight is checked here at run time; the Range attribute alone does not stop a zero or
    ' negative weight from being set.
    Return Weight > 0 AndAlso Enabled AndAlso HasKeyWordStatement()
  End Function

  Public Function CanRankByDate(ByVal e As Date) As Boolean
    ' Accepts an article while its date plus the allowed age is still later than midnight today.
    ' With ArticleDaysOld 3, an article from two days ago at noon gives tomorrow noon, which
    ' passes, and with 0 only an article dated today passes.
    Return e.AddDays(ArticleDaysOld) > Today
  End Function

  Private Function PrepareForRegexTextSearch(ByVal pattern As String) As String
    ' Stars are swapped for a letter and spaces are removed before escaping because Regex.Escape
    ' would add backslashes for spaces, and stars are meant as wildcards. If escaping still
    ' changes the length, the keyword contains other regex characters and is used raw as a
    ' pattern.
    Dim s As String = pattern.Replace("*", "e").Replace(" ", "").Trim()
    If s.Length <> System.Text.RegularExpressions.Regex.Escape(s).Length Then
      Return pattern
    End If
    ' For a plain keyword such as "gold*rally" the probe "golderally" escapes unchanged, so the
    ' search pattern becomes "gold.*rally".
    Return pattern.Replace("*", ".*")
  End Function

  Public Function RankText(ByVal s As String) As Decimal
    ' Empty text or an empty keyword resets Found and the error message, so bound views do not
    ' keep numbers from an earlier search.
    If s = Nothing OrElse Not HasKeyWordStatement() Then
      ErrorInSearch = ""
      Found = 0
      Return 0
    End If
    Try
      Dim MySearchText As String = PrepareForRegexTextSearch(KeyWordStatement)
      ' Matching ignores case. An invalid raw pattern throws here and is handled by the Catch
      ' below, which reports the error and zeroes Found.
      Found = System.Text.RegularExpressions.Regex.Matches(s, MySearchText, System.Text.RegularExpressions.RegexOptions.IgnoreCase).Count

      ErrorInSearch = ""
      If Found > 0 Then
        ' Any number of matches gives the same score, the full weight signed by direction: weight
        ' 60 gives +60 when bullish and -60 when bearish. Math.Round has no effect on the
        ' whole-number product.
        Return Math.Round(Weight * If(BullishOrBearish, 1, -1), 0)
      End If
    Catch ex As Exception
      ErrorInSearch = "Errors in keyword"
      Found = 0
    End Try

    Return 0
  End Function

End Class
<Serializable(), ClassInterface(ClassInterfaceType.AutoDual), ComVisible(True), Bindable(True)> _
Public NotInheritable Class NewsSourceNavigation : Inherits BaseAbstract
  Public Sub New()
  End Sub

  Public Sub New(ByVal e As XElement)
    Load(e)
  End Sub

  Public Enum EnumType
    RootFolder = 1
    Folder = 2
    News = 3
  End Enum
  ''' <summary>
  ''' Only News nodes get the news icon. RootFolder and Folder both fall through to the folder icon.
  ''' </summary>
  Public Property NavigationType() As EnumType = EnumType.Folder
  Public ReadOnly Property Icon() As String
    Get
      Select Case NavigationType
        Case EnumType.News
          Return String.Format("pack://application:,,,/Resources/Graphics/News_Plus_32.png")
        Case Else
          Return String.Format("pack://application:,,,/Resources/Graphics/Folder_32.png")
      End Select
    End Get
  End Property

  ''' <summary>
  ''' Returns the parent of the node whose ItemGUID matches Item: each recursive call passes itself
  ''' as root, so a match in a child returns this node. If the node this is called on matches, the
  ''' caller's root argument is returned. Returns Nothing when no node matches.
  ''' </summary>
  Public Function FindParent(ByVal root As NewsSourceNavigation, ByVal Item As String) As NewsSourceNavigation
    If Item = ItemGUID Then
      Return root
    End If
    ' Children are cast to NewsSourceNavigation while walking, so the tree may hold only
    ' navigation nodes even though Items is typed as BaseAbstract.
    For Each Child As NewsSourceNavigation In Items
      Dim Found As NewsSourceNavigation = Child.FindParent(Me, Item)
      If Found IsNot Nothing Then
        Return Found
      End If
    Next
    Return Nothing
  End Function

  Public Function Find(ByVal Item As String) As NewsSourceNavigation
    If ItemGUID = Item Then
      Return Me
    End If
    For Each Child As NewsSourceNavigation In Items
      Dim Found As NewsSourceNavigation = Child.Find(Item)
      If Found IsNot Nothing Then
        Return Found
      End If
    Next
    Return Nothing
  End Function

  Private _Title As String = "Untitled"
  Public Property Title As String
    Get
      ' Null and empty titles both read as "Untitled", so a cleared title never shows blank.
      If _Title = Nothing Then Return "Untitled"
      Return _Title
    End Get
    Set(value As String)
      _Title = value
      NotifyChange("Title")
    End Set
  End Property

  Private _NewsSourceGUID As String
  Public Property NewsSourceGUID As String
    Get
      Return _NewsSourceGUID
    End Get
    Set(value As String)
      _NewsSourceGUID = value
      NotifyChange("NewsSourceGUID")
    End Set
  End Property

  Private _Items As New ObjectModel.ObservableCollection(Of BaseAbstract)
  Public Property Items As ObjectModel.ObservableCollection(Of BaseAbstract)
    Get
      Return _Items
    End Get
    Set(value As ObjectModel.ObservableCollection(Of BaseAbstract))
      _Items = value
    End Set
  End Property

  Public Overrides Function Save() As XElement
    Dim e As XElement = MyBase.Save()
    ' The Items element is written only when there are children; Load treats a missing element as
    ' no children, so empty nodes round-trip.
    If Items.Count > 0 Then
      Dim ItemsNode As XElement = SuperSubBaseAbstract.CreateNewByName("Items")
      Items.ToList.ForEach(Sub(c) ItemsNode.Add(c.Save()))
      e.Add(ItemsNode)
    End If
    Return e
  End Function

  Public Overrides Sub Load(ByVal e As XElement)
    MyBase.Load(e)
    ' Existing children are cleared before parsing. Any exception is swallowed, so a bad element
    ' leaves the children loaded before it in place with no error raised.
    Items.Clear()
    Try
      If e.Element("Items") IsNot Nothing Then
        For Each ItemNode As XElement In e.Element("Items").Elements()
          Items.Add(New NewsSourceNavigation(ItemNode))
        Next
      End If
    Catch ex As Exception

    End Try
  End Sub

End Class
<Serializable(), Bindable(True), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class NewsSource : Inherits BaseAbstract
  Public Event OnSettingChanged()
  ''' <summary>
  ''' Values are minutes, which RequiresUpdate adds directly to LastUpdated.
  ''' </summary>
  Public Enum EnumFrequency
    [Only_When_Requested] = 0
    Every_Minute = 1
    Every_5_Minutes = 5
    Every_10_Minutes = 10
    Every_15_Minutes = 15
    Every_30_Minutes = 30
    Every_Hour = 60
    Every_2_Hours = 120
    Every_Day = 1440
  End Enum
  Public Sub New()
  End Sub

  Public Sub New(ByVal t As String, ByVal eUrl As String)
    _Title = t
    URL = eUrl
  End Sub

  Public Sub New(ByVal e As XElement)
    Load(e)
  End Sub

  Public Sub NotifySettingChanged()
    RaiseEvent OnSettingChanged()
  End Sub
  Public IsUpdated As Boolean

  Private _Title As String
  Public Property Title() As String
    Get
      Return _Title
    End Get
    Set(ByVal Value As String)
      _Title = Value
      NotifyChange("Title")
    End Set
  End Property

  Private _CustomSource As Boolean
  Public Property CustomSource() As Boolean
    Get
      Return _CustomSource
    End Get
    Set(ByVal Value As Boolean)
      _CustomSource = Value
    End Set
  End Property

  Private _UseAsIndicator As Boolean = True
  Public Property UseAsIndicator() As Boolean
    Get
      Return _UseAsIndicator
    End Get
    Set(ByVal Value As Boolean)
      _UseAsIndicator = Value
    End Set
  End Property
  Private _URL As String
  Public Property URL() As String
    Get
      Return _URL
    End Get
    Set(ByVal Value As String)
      _URL = Value
    End Set
  End Property
  Private _Rank As Decimal
  Public Property Rank() As Decimal
    Get
      Return _Rank
    End Get
    Set(ByVal Value As Decimal)
      _Rank = Value
    End Set
  End Property
  Private _Frequency As EnumFrequency = EnumFrequency.Every_5_Minutes
  Public Property Frequency() As EnumFrequency
    Get
      Return _Frequency
    End Get
    Set(ByVal Value As EnumFrequency)
      _Frequency = Value
    End Set
  End Property
  ''' <summary>
  ''' Starts far in the past, so a newly created source is due for update at once.
  ''' </summary>
  Private _LastUpdated As Date = New Date().AddYears(2)
  Public Property LastUpdated() As Date
    Get
      Return _LastUpdated
    End Get
    Set(ByVal Value As Date)
      _LastUpdated = Value
    End Set
  End Property

  Private _Keywords As New ObjectModel.ObservableCollection(Of KeyWord)
  Public Property Keywords() As ObjectModel.ObservableCollection(Of KeyWord)
    Get
      Return _Keywords
    End Get
    Set(ByVal Value As ObjectModel.ObservableCollection(Of KeyWord))
      _Keywords = Value
    End Set
  End Property

  Public RequiresRankUpdate As Boolean

  Public Function GetFilename() As String
    Return "news_" & ItemGUID & ".xml"
  End Function

  Public Function RequiresUpdate() As Boolean
    ' Due once the interval has fully passed. With Every_15_Minutes and a last update ten minutes
    ' ago, LastUpdated plus 15 minutes is still five minutes ahead, so this returns False.
    ' Only_When_Requested adds zero, so it is due whenever LastUpdated is in the past.
    Return LastUpdated.AddMinutes(Frequency) < Now
  End Function
  Public Overrides Function Save() As XElement
    Dim e As XElement = MyBase.Save()
    If Keywords.Count > 0 Then
      Dim KeywordsNode As XElement = SuperSubBaseAbstract.CreateNewByName("Keywords")
      Keywords.ToList.ForEach(Sub(c) KeywordsNode.Add(c.Save()))
      e.Add(KeywordsNode)
    End If
    Return e
  End Function

  Public Overrides Sub Load(ByVal e As XElement)
    MyBase.Load(e)
    ' Keywords are cleared and then rebuilt from the Keywords element. A parsing exception is
    ' swallowed, so only the keywords read before it remain.
    Keywords.Clear()
    Try
      If e.Element("Keywords") IsNot Nothing Then
        For Each KeyWordNode As XElement In e.Element("Keywords").Elements()
          Keywords.Add(New KeyWord(KeyWordNode))
        Next
      End If
    Catch ex As Exception

    End Try
  End Sub

  Public Overrides Function IsValid() As Boolean
    ' The error list is cleared before ApplyRules runs, so the result reflects only this
    ' validation run.
    Errors.Clear()
    ApplyRules()
    Return Not Errors.HasErrors()
  End Function

  Public Sub TimeStampLastUpdated()
    LastUpdated = Now
  End Sub
  Public Function RankTitle() As String
    ' Shows the magnitude only: a rank of -40 gives "40%", and the direction comes from
    ' BullishBearishTitle.
    Return Math.Abs(Rank) & "%"
  End Function
  Public Function BullishBearishTitle() As String
    ' A rank of exactly zero counts as bearish here and shows red in both indicator color methods.
    Return If(Rank <= 0, "Bearish", "Bullish")
  End Function

  Public Function GetIndicatorColorAsString() As String
    Return If(Rank <= 0, "Red", "Green")
  End Function
  Public Function GetIndicatorColor() As System.Windows.Media.Color
    Return If(Rank <= 0, System.Windows.Media.Colors.Red, System.Windows.Media.Colors.Green)
  End Function

  Public Sub RemoveKeywordsThatAreEmpty()
    ' ToList takes a snapshot first, so the observable collection is not changed while it is being
    ' enumerated.
    Keywords.Where(Function(x) Not x.HasKeyWordStatement()).ToList.ForEach(Sub(x) Keywords.Remove(x))
  End Sub
  Public Function HasKeywords() As Boolean
    ' Unlike KeyWord.IsRankable, this ignores Weight, so a keyword with weight 0 still counts
    ' here.
    Return Keywords.Where(Function(x) x.Enabled AndAlso x.HasKeyWordStatement()).Count > 0
  End Function
  Public Function CanUseAsCondition() As Boolean
    Return UseAsIndicator And HasKeywords()
  End Function
  Public Function InRankRange(p1 As Decimal) As Boolean
    ' Both bounds are inclusive; a single keyword at full weight scores exactly +100 or -100,
    ' which is inside the range.
    Return p1 >= -100 AndAlso p1 <= 100
  End Function
End Class
<Serializable(), ClassInterface(ClassInterfaceType.AutoDual), ComVisible(True)> _
Public NotInheritable Class ProductLookUpArgument : Inherits OrderCallBackArgument
  Public Quote As Quote
End Class
<Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public NotInheritable Class PreviewOrderArgument : Inherits OrderCallBackArgument
  ''' <summary>
  ''' Continue is set from DoContinue, so the callback receiver can tell whether the order should
  ''' proceed.
  ''' </summary>
  Public Sub New(ByVal e As Order, ByVal state As Object, ByVal DoContinue As Boolean)
    OrderInfo = e
    CustomState = state
    [Continue] = DoContinue
  End Sub

  Public OrderInfo As Order
  Public CustomState As Object
End Class

<Serializable(), ClassInterface(ClassInterfaceType.AutoDual), ComVisible(True), Bindable(False)> _
Public NotInheritable Class OrderCommand
  Public Enum EnumOrderCommands
    Na = 0
    Cancel = 1
    Cancel_All = 2
    Modify = 3
    Place_Prepared = 4
    Close_Position = 5
    Close_All_Positions = 6
  End Enum
  Public Enum EnumOrderSubCommands
    Na = 0
    [Decimal] = 1
    All = 2
    Selected = 3
  End Enum
  Public Enum EnumItemType
    Na = 0
    iOrder = 1
    iOrder_Queue = 2
    iAccount_Position = 3
  End Enum

  Public Type As EnumItemType
  Public Comand As EnumOrderCommands
  Public SubComand As EnumOrderSubCommands
  Public SubComandKey As String
  Public TargetObject As AccountBase

  Public Function CanHaveSubCommands(ByVal e As EnumOrderCommands) As Boolean
    ' Only Cancel accepts sub-commands (such as All or Selected); every other command returns
    ' False.
    Select Case e
      Case EnumOrderCommands.Cancel
        Return True
    End Select
    Return False
  End Function

End Class
End Namespace
