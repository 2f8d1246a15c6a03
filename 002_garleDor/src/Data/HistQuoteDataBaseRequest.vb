' Defines the request objects for historical bar data, along with a plain argument holder for a
' data feed and a base type for data points. HistQuoteDataBaseRequest holds the quote, interval,
' time span and start/end times. It builds a text ID from these and persists the quote through
' XML. It also counts server requests and expires 15 seconds after it is built.
' HistoricalQuoteDataRequest overrides StartTime and EndTime so that reading them computes values
' from Time_Span and the auto flags, instead of returning the stored fields. Because of that, ID,
' CompareTo and AdjustStartTimeToLimit all see the computed times.
Imports garleDor.Abstracts
Imports System.Xml.Linq
Imports System.Runtime.InteropServices

Namespace Data
<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class HistQuoteDataBaseRequest : Inherits SubscriptionObject

    ''' <summary>
    ''' Minute intervals use their minute count as value (Daily 1440 = 24×60, Weekly 10080 =
    ''' 7×1440), while second intervals sit in the 500s, so raw values do not order by length:
    ''' _5_Secs (505) is larger than _60_Minute (60).
    ''' </summary>
    Public Enum EnumBarInterval
        ''' <summary>
        ''' Note: _1_Secs will be treated as last sale data
        ''' </summary>
        <ComponentModel.Description("Last Sale")>
        _1_Secs = 501
        <ComponentModel.Description("5 Second")>
        _5_Secs = 505
        <ComponentModel.Description("10 Second")>
        _10_Secs = 510
        <ComponentModel.Description("15 Second")>
        _15_Secs = 515
        <ComponentModel.Description("30 Second")>
        _30_Secs = 530
        <ComponentModel.Description("1 Minute")>
        _1_Minute = 1
        <ComponentModel.Description("3 Minute")>
        _3_Minute = 3
        <ComponentModel.Description("5 Minute")>
        _5_Minute = 5
        <ComponentModel.Description("15 Minute")>
        _15_Minute = 15
        <ComponentModel.Description("30 Minute")>
        _30_Minute = 30
        <ComponentModel.Description("60 Minute")>
        _60_Minute = 60
        <ComponentModel.Description("Daily")>
        Daily = 1440
        <ComponentModel.Description("Weekly")>
        Weekly = 10080
        <ComponentModel.Description("Monthly")>
        Monthly = 43680
        <ComponentModel.Description("Yearly")>
        Yearly = 524160

    End Enum

    Public Enum EnumIntervalUnit
        <ComponentModel.Description("Milliseconds")>
        MilliSeconds
        <ComponentModel.Description("Seconds")>
        Seconds
        <ComponentModel.Description("Minutes")>
        Minutes
        <ComponentModel.Description("Hours")>
        Hours
        <ComponentModel.Description("Days")>
        Days
        <ComponentModel.Description("Weeks")>
        Weeks
        <ComponentModel.Description("Months")>
        Months
    End Enum

    ''' <summary>
    ''' Values are day counts that GetStartTimeBasedOnChartTimeSpan subtracts from today's session
    ''' start; __Intraday (0) and __1_Day (1) count as intraday, and _Custom_Day makes start and end
    ''' come from the stored fields.
    ''' </summary>
    Public Enum EnumBarTimeSpan
        <ComponentModel.Description("Intraday")>
        __Intraday = 0
        <ComponentModel.Description("Last Day")>
        __1_Day = 1
        <ComponentModel.Description("2 Last Days")>
        __2_Days = 2
        <ComponentModel.Description("5 Days")>
        __5_Days = 5
        <ComponentModel.Description("Last Week")>
        _1_Week = 7
        <ComponentModel.Description("Last Month")>
        _1_Month = 31
        <ComponentModel.Description("Last 3 Months")>
        _3_Months = 90
        <ComponentModel.Description("Last 6 Months")>
        _6_Months = 180
        <ComponentModel.Description("Last Year")>
        _1_Year = 365
        <ComponentModel.Description("Last 2 years")>
        _2_Year = 730
        <ComponentModel.Description("Last 5 Years")>
        _5_Years = 1825
        <ComponentModel.Description("Custom Days")>
        _Custom_Day = 25000
    End Enum

    Public Enum EnumChartTypes
        Line_Open
        Line_High
        Line_Low
        Line_Close
        Candle
    End Enum

    ''' <summary>
    ''' RequiresTruncation in the derived request reports true for any value above zero.
    ''' </summary>
    Property Truncated_Intervals As Integer

    Event OnIntervalChange(ByVal e As EnumBarInterval)
    Event OnChartTimeSpanChanged(ByVal value As EnumBarTimeSpan)

    Property BarHistoryType As DataFeedArgument.ATBarHistoryType

    ''' <summary>
    ''' Joins symbol, the interval's numeric value and both times' ticks. Since StartTime and
    ''' EndTime are overridable and computed in the derived class, the same object can yield
    ''' different IDs at different moments.
    ''' </summary>
    Public Overridable ReadOnly Property ID As String
        Get
            Return GetID(Quote.symbol, Interval, StartTime, EndTime)
        End Get
    End Property
    Property Type As Quote.EnumType = Quote.Enumtype.EQ

    ''' <summary>
    ''' If true it will get back in the request stack by use of the framework
    ''' If false it will ignore the request to the request stack
    ''' </summary>
    ''' <returns></returns>
    Property IgnoreRequest As Boolean

    ''' <summary>
    ''' Ticks keep requests for the same symbol and interval distinct when their ranges differ even
    ''' by a fraction of a second.
    ''' </summary>
    Shared Function GetID(symbol As String, b As EnumBarInterval, s As Date, e As Date) As String
        Return symbol & "_" & b & "_" & s.Ticks & "_" & e.Ticks
    End Function

    ''' <summary>
    ''' Gives the ID this request would have with another interval, keeping its symbol and current
    ''' times.
    ''' </summary>
    Public Function GetID(b As EnumBarInterval) As String
        Return GetID(Quote.symbol, b, StartTime, EndTime)
    End Function

    ''' <summary>
    ''' Both default to the moment of construction, so a fresh base request has an empty range.
    ''' </summary>
    Public Overridable Property StartTime As Date = Now
    Public Overridable Property EndTime As Date = Now

    Property Quote As New Quote

    ''' <summary>
    ''' Initialising the backing field, not Interval, means no change notification or event fires at
    ''' construction.
    ''' </summary>
    Private Property _Interval As EnumBarInterval = EnumBarInterval._60_Minute

    ''' <summary>
    ''' If true it will request quote data to be processed also
    ''' </summary>
    ''' <returns></returns>
    Property ProcessQuoteRequest As Boolean

    Property AppendsQuoteData As Boolean = True

    Property SaveChartToDisk As Boolean

    ''' <summary>
    ''' Custom Class should Provide Custom Logic
    ''' For example on weekends Start time might equal to End time which is Friday
    ''' </summary>
    ''' <returns></returns>
    Property UseSyncStartEndTimeLogic As Boolean = True

    ''' <summary>
    ''' The base loads first, then the quote is read from the child stored under the key "Quote",
    ''' matching what Save writes.
    ''' </summary>
    Public Overrides Sub Load(e As XElement)
        MyBase.Load(e)
        Quote.LoadByKey(e, NameOf(Quote))
    End Sub

    ''' <summary>
    ''' Only the quote's minimal form is added, under the same "Quote" key that Load reads.
    ''' </summary>
    Public Overrides Function Save() As XElement
        Dim root As XElement = MyBase.Save
        SaveToByKey(root, NameOf(Quote), Quote.SaveMinimum)
        Return root
    End Function

    ''' <summary>
    ''' Every assignment, even of the current value, notifies both Interval and "IntervalConverted"
    ''' and raises OnIntervalChange; NormalizeIntervalAndTimeSpan assigns through this setter, so it
    ''' triggers them too.
    ''' </summary>
    Property Interval As EnumBarInterval
        Get
            Return _Interval
        End Get
        Set(ByVal value As EnumBarInterval)

            _Interval = value
            NotifyChange(NameOf(Interval))
            NotifyChange("IntervalConverted")
            RaiseEvent OnIntervalChange(_Interval)
        End Set
    End Property

    Private Property _ChartTimeSpan As EnumBarTimeSpan
    ''' <summary>
    ''' The backing field starts at __Intraday (0), its default value.
    ''' </summary>
    Property Time_Span As EnumBarTimeSpan
        Get
            Return _ChartTimeSpan
        End Get
        Set(ByVal value As EnumBarTimeSpan)
            _ChartTimeSpan = value
            NotifyChange(NameOf(Time_Span))
            RaiseEvent OnChartTimeSpanChanged(value)
        End Set
    End Property

    ''' <summary>
    ''' Orders requests by ID, ignoring case; an argument of another type makes CType throw.
    ''' </summary>
    Public Overrides Function CompareTo(ByVal o As BaseAbstract) As Integer
        Dim c = CType(o, HistQuoteDataBaseRequest)
        Return String.Compare(ID, c.ID, StringComparison.InvariantCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' In the derived request the setters only write the stored fields, so these values show up
    ''' through the getters only when the auto flags are off or the span is _Custom_Day.
    ''' </summary>
    Sub SyncStartEndTimes(e As DataSourceContext)
        StartTime = e.CurrentDayStartTime
        EndTime = e.CurrentDayEndTime

    End Sub

    ''' <summary>
    ''' Counts server calls for this request; with Limit 3, ServerRequestIsOverLimit turns true only
    ''' after the fourth increment.
    ''' </summary>
    Private _ServerRequest As Integer = 0
    Sub IncrementRequestCounter()
        _ServerRequest += 1
    End Sub

    Sub ResetRequestCounter()
        _ServerRequest = 0
    End Sub

    Function ServerRequestIsOverLimit(Limit As Integer) As Boolean
        Return _ServerRequest > Limit
    End Function

    ''' <summary>
    ''' Errors is cleared first so messages from an earlier check do not pile up; quote problems are
    ''' added, then the base check gives the result.
    ''' </summary>
    Public Overrides Function IsValid() As Boolean
        Errors.Clear()
        If Quote Is Nothing Then
            Errors.Add("Quote is nothing")
        ElseIf Not Quote.IsValid Then
            Errors.Add(Quote.Errors)
        End If
        Return MyBase.IsValid()
    End Function


    ''' <summary>
    ''' Set once when the object is built; IsExpired compares strictly, so the request is still live
    ''' at exactly Expires.
    ''' </summary>
    Property Expires As Date = Now.AddSeconds(15)

    Function IsExpired() As Boolean
        Return Now.Ticks > Expires.Ticks
    End Function

    ''' <summary>
    ''' __Intraday and __1_Day pass the "&lt;= 1" test; __2_Days and longer spans count as intraday
    ''' only when the span is _Custom_Day.
    ''' </summary>
    Function IsIntradayRequest() As Boolean
        Return Time_Span <= EnumBarTimeSpan.__1_Day OrElse Time_Span = EnumBarTimeSpan._Custom_Day
    End Function

    ''' <summary>
    ''' Compares lengths in ticks because raw enum values do not order by duration. Intraday
    ''' requests are capped at 60 minutes (Daily becomes _60_Minute); longer spans are raised to at
    ''' least Daily (_15_Minute with _5_Days becomes Daily).
    ''' </summary>
    Sub NormalizeIntervalAndTimeSpan()
        If IsIntradayRequest() Then
            If HistoricalDataPointChain.IntervalToTicks(Interval) > HistoricalDataPointChain.IntervalToTicks(EnumBarInterval._60_Minute) Then Interval = EnumBarInterval._60_Minute
        Else
            If HistoricalDataPointChain.IntervalToTicks(Interval) < HistoricalDataPointChain.IntervalToTicks(EnumBarInterval.Daily) Then Interval = EnumBarInterval.Daily
        End If
    End Sub

    Function AdjustStartTimeToLimit(l As Integer) As Date
        Return AdjustStartTimeToLimit(StartTime, EndTime, l)
    End Function

    ''' <summary>
    ''' Duration is absolute, so the order of s and e does not matter. If the range holds more than
    ''' l bars, start moves to e minus (l−1) bars. Example: 09:30 to 16:00 with _5_Minute gives
    ''' 390/5 = 78 bars; with l = 10, start becomes 16:00 − 45 min = 15:15.
    ''' </summary>
    Function AdjustStartTimeToLimit(s As Date, e As Date, l As Integer) As Date
        Dim duration As TimeSpan = s.Subtract(e).Duration
        Dim intervalSpan = HistoricalDataPointChain.IntervalToTimeSpan(Interval)

        If (duration.Ticks / intervalSpan.Ticks) > l Then
            Return e.Subtract(TimeSpan.FromTicks((l - 1) * intervalSpan.Ticks))
        Else
            Return s
        End If
    End Function
End Class


<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class HistoricalQuoteDataRequest : Inherits HistQuoteDataBaseRequest

    Public Enum EnumMultipleDays_DaysType
        <ComponentModel.Description("Last Days")>
        DaysBack_Including_Ending_Day = 0
        <ComponentModel.Description("Last Custom Days from Ending Time")>
        DaysBack
    End Enum


    ''' <summary>
    ''' Stored raw values in Eastern time; the getters return them only when the auto flag is off or
    ''' the span is _Custom_Day.
    ''' </summary>
    Private _StartTime As Date = MarketMath.TimeEST.AddDays(-7)
    Private _EndTime As Date = MarketMath.TimeEST

    Property IncludeExtendedHours As Boolean

    Property IgnoreAutoTimeSpanIntradayRule As Boolean

    Private _UseAutoTimeSpanForEndTime As Boolean
    ''' <summary>
    ''' Start time is automatic by default, end time is not.
    ''' </summary>
    Private _UseAutoTimeSpanForStartTime As Boolean = True

    ''' <summary>
    ''' When exactly one auto flag is on, the ID drops both times and is just symbol and interval,
    ''' e.g. "XYZ_5" for _5_Minute.
    ''' </summary>
    Public Overrides ReadOnly Property ID As String
        Get
            If UseAutoTimeSpanForEndTime = UseAutoTimeSpanForStartTime Then
                Return MyBase.ID
            Else
                Return Quote.symbol & "_" & Interval
            End If

        End Get
    End Property

    ''' <summary>
    ''' Reading back after setting may give a different value, because the getter recomputes from
    ''' Time_Span when the auto flag is on.
    ''' </summary>
    Public Overrides Property StartTime As Date
        Get
            Return GetStartTimeBasedOnChartTimeSpan()
        End Get
        Set(ByVal value As Date)
            _StartTime = value
        End Set
    End Property

    Public Overrides Property EndTime As Date
        Get
            Return GetEndTimeBasedOnChartTimeSpan()
        End Get
        Set(ByVal value As Date)
            _EndTime = value
        End Set
    End Property

    ''' <summary>
    ''' Forced to true when the span is not __Intraday, the stored end date matches local today as a
    ''' short date string, and IgnoreAutoTimeSpanIntradayRule is off; otherwise the stored flag
    ''' decides.
    ''' </summary>
    Property UseAutoTimeSpanForEndTime As Boolean
        Get
            If Not Time_Span = EnumBarTimeSpan.__Intraday AndAlso _EndTime.Date.ToShortDateString = DateTime.Now.ToShortDateString AndAlso Not IgnoreAutoTimeSpanIntradayRule Then
                Return True
            Else
                Return _UseAutoTimeSpanForEndTime
            End If
        End Get
        Set(ByVal value As Boolean)
            _UseAutoTimeSpanForEndTime = value
        End Set
    End Property

    ''' <summary>
    ''' The same rule applies to the start time; the default stored start is seven days back, so the
    ''' rule fires only after _StartTime is set to today.
    ''' </summary>
    Property UseAutoTimeSpanForStartTime As Boolean
        Get
            If Not Time_Span = EnumBarTimeSpan.__Intraday AndAlso _StartTime.Date.ToShortDateString = DateTime.Now.ToShortDateString AndAlso Not IgnoreAutoTimeSpanIntradayRule Then
                Return True
            Else
                Return _UseAutoTimeSpanForStartTime
            End If
        End Get
        Set(ByVal value As Boolean)
            _UseAutoTimeSpanForStartTime = value
        End Set
    End Property

    Property IsSafeRequest As Boolean

    ''' <summary>
    ''' For example Day request should be sending multi day request to the server
    ''' </summary>
    ''' <returns></returns>
    Property RequiresMultipleDays As Boolean

    Property Avoid_Weekends As Boolean

    Property MultipleDays_Days_Back As Integer

    Property MultipleDays_DaysType As EnumMultipleDays_DaysType

    ''' <summary>
    ''' Intraday ends at the current Eastern time, and _Custom_Day keeps the stored end. Every other
    ''' span ends at MarketMath's intraday end time for the current Eastern time.
    ''' </summary>
    Friend Function GetEndTimeBasedOnChartTimeSpan() As Date

        If UseAutoTimeSpanForEndTime Then
            Select Case Time_Span
                Case EnumBarTimeSpan.__Intraday
                    Return MarketMath.TimeEST

                Case EnumBarTimeSpan._Custom_Day
                    Return _EndTime

                Case Else
                    Return MarketMath.GetConvertedToIntraDayEndTime(MarketMath.TimeEST)
            End Select

        Else
            Return _EndTime
        End If

    End Function

    Private Function GetIntraDayStartTime_AutoTimeSpan() As Date
        ' The start time of day is added to the date, whatever the culture. The date comes from
        ' local Today, not Eastern time.
        Return Today.Date.Add(If(IncludeExtendedHours, MarketMath.ExtendedHoursStartTime, MarketMath.IntraDayStartTime_TimeOfDay))
    End Function

    ''' <summary>
    ''' Intraday starts at today's session start (extended or regular) and _Custom_Day keeps the
    ''' stored start. Other spans subtract their day count, e.g. _1_Week starts seven days before
    ''' today's session start and _1_Month 31 days before.
    ''' </summary>
    Friend Function GetStartTimeBasedOnChartTimeSpan() As Date

        If UseAutoTimeSpanForStartTime Then
            Select Case Time_Span
                Case EnumBarTimeSpan.__Intraday
                    Return GetIntraDayStartTime_AutoTimeSpan()

                Case EnumBarTimeSpan._Custom_Day
                    Return _StartTime

                Case Else
                    Return GetIntraDayStartTime_AutoTimeSpan.AddDays(CInt(Time_Span) * -1)
            End Select
        Else
            Return _StartTime
        End If
    End Function

    Public Overrides Function CompareTo(ByVal o As BaseAbstract) As Integer
        Dim c = CType(o, HistQuoteDataBaseRequest)
        Return String.Compare(ID, c.ID, StringComparison.InvariantCultureIgnoreCase)
    End Function

    Function RequiresTruncation() As Boolean
        Return Truncated_Intervals > 0
    End Function
End Class

<Serializable()>
<ComVisible(True)>
<System.ComponentModel.Bindable(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class HistoricalDataPointBase : Inherits BaseAbstract
    ''' <summary>
    ''' Each assignment raises a change notification for Date.
    ''' </summary>
    Property [Date] As Date
        Get
            Return _Date
        End Get
        Set(ByVal value As Date)
            _Date = value
            NotifyChange(NameOf([Date]))
        End Set
    End Property
    Private _Date As Date
End Class

''' <summary>
''' A settings holder for a data feed call; its only logic is the minute rounding helpers.
''' </summary>
<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public NotInheritable Class DataFeedArgument
    Public Sub New()
    End Sub

    Enum ATBarHistoryType
        ''' <summary>
        ''' Will be loading the intraday data
        ''' </summary>
        BarHistoryIntraday
        ''' <summary>
        ''' WILL be loading the DailyData
        ''' </summary>
        BarHistoryDaily
        ''' <summary>
        ''' WILL be loading the weekly data
        ''' </summary>
        BarHistoryWeekly
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so zero is not a named member; the rest follow as 2 to 6.
    ''' </summary>
    Enum ATBarHistoryTypeErrors
        Timed_Out = 1
        No_Data
        ERRORS
        INVALID_REQUEST
        No_symbol
        Service_Was_Not_Ready
    End Enum

    Property Symbol As String
    ''' <summary>
    ''' Be careful in defining this. server data donwload might fail
    ''' For example for VBARS month of february is not allowed less than 180 months
    ''' </summary>
    ''' <returns></returns>
    Property BarHistoryType As ATBarHistoryType = ATBarHistoryType.BarHistoryIntraday
    ''' <summary>
    ''' This will use for the intraday data load only
    ''' </summary>
    ''' <returns></returns>
    Property TimeOutInSecs As Integer = 7
    ''' <summary>
    ''' For BarSize, data in MINUTES
    ''' E.G 5 for 5 minute bar
    ''' 60 for 1 hour bar
    ''' It stand for frequency of intraday data
    ''' NORMALLY CHARTING VBAR AND BARSIZE WILL BE the same
    ''' </summary>
    ''' <returns></returns>
    Property IntradayMinutes As Integer = 5
    Property HasErrors As Boolean


    ''' <summary>
    ''' Defaults to a one-day window ending at the current Eastern time.
    ''' </summary>
    Property StartTime As Date = MarketMath.TimeEST.AddDays(-1)
    Property Endtime As Date = MarketMath.TimeEST

    ''' <summary>
    ''' Drops seconds and milliseconds, then adds a minute, so even an exact minute moves up:
    ''' 10:15:42.300 and 10:15:00 both become 10:16:00. Ticks below one millisecond are not removed.
    ''' </summary>
    Function RoundUpTimeNearMinute(e As Date) As Date
        Return e.Subtract(New TimeSpan(0, 0, 0, e.Second, e.Millisecond)).AddMinutes(1)
    End Function


    ''' <summary>
    ''' Truncates down to the minute, e.g. 10:15:42.300 becomes 10:15:00, leaving ticks below one
    ''' millisecond in place.
    ''' </summary>
    Function RoundAtTimeNearMinute(e As Date) As Date
        Return e.Subtract(New TimeSpan(0, 0, 0, e.Second, e.Millisecond))
    End Function

    ''' <summary>
    ''' This and the two path helpers below return Symbol as is.
    ''' </summary>
    Function GetRootFolderName() As String
        Return Symbol
    End Function

    Function GetFileName() As String
        Return Symbol
    End Function

    Function GetFullPath() As String
        Return Symbol
    End Function


End Class

End Namespace
