' Shared helpers for trading calculations that keep no state: price and share arithmetic,
' percentage and profit figures, simple statistics over Double sequences, tick and calendar
' conversions, and tests of a time against fixed session boundaries. Many overloads fill in
' defaults and forward to a fuller overload, such as ConvertShares defaulting to the last price
' and GetPrecision defaulting to 2 and 5 digits. The session tests compare only TimeOfDay against
' the fixed clock times 08:00, 09:30, 16:00 and 20:00, and the parameterless forms read the
' current time from TimeEST. The statistics helpers build on each other, with CalcMath dispatching
' to Median and Modes.
Imports System.Runtime.InteropServices

Namespace Abstracts

<Serializable, ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
   Public Class MarketMath
    ''' <summary>
    ''' Chooses whether ConvertShares treats its amount as a share count, returned as is, or as
    ''' money to divide by price times multiplier.
    ''' </summary>
    Public Enum EnumShareConversionType
        By_Shares_or_Lots
        By_Dollar_Amount
    End Enum
    ''' <summary>
    ''' Direction in which ConvertShares rounds a share count derived from money, at the digit
    ''' position passed with it.
    ''' </summary>
    Public Enum EnumShareConversionTypeRoundingDirection
        Up
        Down
    End Enum
#Region "Tick Conversion Routines"
    ''' <summary>
    ''' Values are in milliseconds (Seconds = 1000, Minutes = 60000, Hours = 3600000); GetTickFactor
    ''' multiplies them by ticks per millisecond.
    ''' </summary>
    Public Enum EnumTickConversionFactor
        Milliseconds = 1
        Seconds = (Milliseconds * 10 ^ 3)
        Minutes = (Seconds * 60)
        Hours = (Minutes * 60)
    End Enum

    ''' <summary>
    ''' Expected value per trade: win rate times average win minus loss rate times average loss,
    ''' with both amounts taken as magnitudes. A rate above 1 is read as a percent, so 60 and 0.6
    ''' agree: 0.6 × 200 − 0.4 × 100 = 80. A rate of exactly 1 is read as 100%.
    ''' </summary>
    Public Shared Function Profitability(pctWinsOutOf100 As Decimal, avgWinAmount As Decimal, avgLossAmount As Decimal) As Decimal
        If pctWinsOutOf100 > 1 Then pctWinsOutOf100 = pctWinsOutOf100 / 100
        Dim PctLosses As Decimal = 1 - pctWinsOutOf100
        Return (pctWinsOutOf100 * Math.Abs(avgWinAmount)) - (PctLosses * Math.Abs(avgLossAmount))
    End Function

    ''' <summary>
    ''' Rounds to the nearest multiple of ByWhat: 10.13 by 0.25 gives 40.52, then 41, then 10.25.
    ''' Decimal Math.Round sends midpoints to the even count, and a ByWhat of 0 throws
    ''' DivideByZeroException.
    ''' </summary>
    Public Shared Function Round(what As Decimal, ByWhat As Decimal) As Decimal
        Return (ByWhat * Math.Round((what / ByWhat), 0))
    End Function

    ''' <summary>
    ''' Floors a date to the start of its interval by removing the tick remainder, keeping Kind:
    ''' 10:07:30 with 5 minutes leaves 10:05:00. Intervals count from 0001-01-01 midnight, so they
    ''' line up with clock boundaries. The Decimal is converted to whole minutes for the TimeSpan,
    ''' and a zero interval makes Mod divide by zero.
    ''' </summary>
    Public Shared Function GetIntervalSnapPointByMinute(d As Date, intervalInMinutes As Decimal) As DateTime
        Dim Remainder As Long = d.Ticks Mod New TimeSpan(0, intervalInMinutes, 0).Ticks
        Return New Date(d.Ticks - Remainder, d.Kind)
    End Function
    ''' <summary>
    ''' Same flooring as GetIntervalSnapPointByMinute, with the interval given in seconds.
    ''' </summary>
    Public Shared Function GetIntervalSnapPointBySecound(d As Date, intervalInSeconds As Decimal) As DateTime
        Dim Remainder As Long = d.Ticks Mod New TimeSpan(0, 0, intervalInSeconds).Ticks
        Return New Date(d.Ticks - Remainder, d.Kind)
    End Function

    ''' <summary>
    ''' Maps Data onto 0 to 1 within the range, first widening the range to take in Data, so a value
    ''' outside the range gives 0 or 1: Data 5 in 0..10 gives 0.5, and Data 15 widens the high bound
    ''' to 15 and gives 1. When Data and both bounds are equal, the division is by zero.
    ''' </summary>
    Public Shared Function Normalize(Data As Decimal, HighRange As Decimal, LowRange As Decimal) As Decimal
        LowRange = Math.Min(Math.Min(Data, LowRange), HighRange)
        HighRange = Math.Max(Math.Max(Data, LowRange), HighRange)
        Return (Data - LowRange) / (HighRange - LowRange)
    End Function

    ''' <summary>
    ''' UnixTimestamp is number of seconds between a particular date and the Unix Epoch on January 1st, 1970 at UTC.
    ''' </summary>
    ''' <param name="d">The date to convert.</param>
    ''' <returns>A double equal to the number of seconds.</returns>
    Public Shared Function UnixTimestampFromDateTime(d As DateTime) As Double
        Return UnixTimestampFromDateTime(d, True)
    End Function

    ''' <summary>
    ''' UnixTimestamp is number of seconds between a particular date and the Unix Epoch on January 1st, 1970 at UTC.
    ''' </summary>
    ''' <param name="d">The date to convert.</param>
    ''' <returns>A double equal to the number of seconds.</returns>
    Public Shared Function UnixTimestampFromDateTime(d As DateTime, UseShortDate As Boolean) As Double
        ' With UseShortDate the time of day is dropped, the date is converted to UTC, and the
        ' whole hours left by that conversion are subtracted. Any minutes left by the conversion
        ' are kept.
        If UseShortDate Then
            d = New DateTime(d.Year, d.Month, d.Day).ToUniversalTime()
            d = d.AddHours(d.Hour * -1)
        End If
        ' The epoch has Kind Unspecified and Subtract works on raw ticks, so when UseShortDate is
        ' False, d is measured as it stands.
        Return d.Subtract(New DateTime(1970, 1, 1, 0, 0, 0)).TotalSeconds
    End Function

    ''' <summary>
    ''' Returns every value tied for the highest count, but only when that count exceeds 1:
    ''' {1,2,2,3,3} gives 2 and 3, while {1,2,3} gives nothing. Max throws on an empty list. The
    ''' result is a deferred query over the grouped list.
    ''' </summary>
    Public Shared Function Modes(list As IEnumerable(Of Double)) As IEnumerable(Of Double)
        Dim highestCount As Integer
        Dim result = list.GroupBy(Function(values) values).Select(Function(valueCluster) New A.ID(Of Double, Integer)(valueCluster.Key, valueCluster.Count)).ToList
        highestCount = result.Max(Function(x) x.Occurrence)
        Return From x In result
            Where x.Occurrence = highestCount AndAlso highestCount > 1
            Select x.Value
    End Function
    ''' <summary>
    ''' Sorts ascending (descending, then reversed) and takes the middle element, or the mean of the
    ''' two middle ones: {4,1,3,2} sorts to 1,2,3,4, the index is 2, and the result is (3 + 2) / 2 =
    ''' 2.5. The sorted query is deferred, so Count and each ElementAt run it again. An empty source
    ''' throws from ElementAt(0).
    ''' </summary>
    Public Shared Function Median(source As IEnumerable(Of Double)) As Double
        source = source.OrderByDescending(Function(n) n).Reverse()
        Dim c = source.Count
        Dim r As Double
        Dim index = c \ 2
        If c Mod 2 = 0 Then
            r = (source.ElementAt(index) + source.ElementAt(index - 1)) / 2D
        Else
            r = source.ElementAt(index)
        End If
        Return r
    End Function
    Public Enum EnumMathCalculationTypes
        Average = 1
        Median = 2
        Mode_Average = 3
        Range = 4
        Sum = 5
        Min = 6
        Max = 7
    End Enum
    ''' <summary>
    ''' An empty list gives NaN for Average (0 / 0 in Double) and throws for Min, Max and Range.
    ''' Mode_Average averages the modes, or gives the median when no value repeats. Unknown types
    ''' return 0.
    ''' </summary>
    Public Shared Function CalcMath(l As IEnumerable(Of Double), e As EnumMathCalculationTypes) As Double
        Select Case e
            Case EnumMathCalculationTypes.Average
                Return l.Sum() / l.Count
            Case EnumMathCalculationTypes.Median
                Return Median(l)
            Case EnumMathCalculationTypes.Mode_Average
                ' Modes runs twice here, once to test for any repeated value and once to average
                ' the tied modes.
                If Modes(l).Count() > 0 Then Return Modes(l).Average()
                Return Median(l)
            Case EnumMathCalculationTypes.Range
                Return (l.Max - l.Min)
            Case EnumMathCalculationTypes.Sum
                Return l.Sum
            Case EnumMathCalculationTypes.Max
                Return l.Max
            Case EnumMathCalculationTypes.Min
                Return l.Min
            Case Else
                Return 0
        End Select
    End Function

#Region "Rounding"

    ''' <summary>
    ''' Rounds up to a multiple of 10^Digit: Digit 2 turns 1234 into 1300, and Digit -2 turns 1.234
    ''' into 1.24. Digit 0 gives a plain ceiling.
    ''' </summary>
    Public Shared Function RoundUpByDigits(num As Double, Digit As Integer) As Double
        Return Math.Ceiling(num / (10D ^ Digit)) * (10D ^ Digit)
    End Function

    ''' <summary>
    ''' Floor counterpart of RoundUpByDigits: Digit 2 turns 1299 into 1200, and Digit -1 turns 3.79
    ''' into 3.7.
    ''' </summary>
    Public Shared Function RoundDownByDigits(num As Double, Digit As Integer) As Double
        Return Math.Floor(num / (10D ^ Digit)) * (10D ^ Digit)
    End Function

    ''' <summary>
    ''' Uses the quote's last price.
    ''' </summary>
    Public Shared Function ConvertShares(q As Quote, Amount As Integer, e As garleDor.Abstracts.MarketMath.EnumShareConversionType, d As garleDor.Abstracts.MarketMath.EnumShareConversionTypeRoundingDirection, Digit As Integer) As Integer
        Return ConvertShares(q, CommonShared.EnumQuotePriceType.Last_Price, Amount, e, d, Digit)
    End Function

    ''' <summary>
    ''' Share counts come back unchanged and unrounded. A dollar amount is divided by price times
    ''' multiplier: 1000 at price 30 with multiplier 1 gives 33.33, which rounds Down at Digit 0 to
    ''' 33 or Up to 34. A zero price or amount returns 0 before any division.
    ''' </summary>
    Public Shared Function ConvertShares(q As Quote, f As CommonShared.EnumQuotePriceType, Amount As Integer, e As garleDor.Abstracts.MarketMath.EnumShareConversionType, d As garleDor.Abstracts.MarketMath.EnumShareConversionTypeRoundingDirection, Digit As Integer) As Integer
        Dim Price As Decimal = q.GetPriceFromPriceType(f)
        Dim r As Double = Amount
        If Price = 0 OrElse Amount = 0 Then Return 0
        Select Case e
            Case EnumShareConversionType.By_Shares_or_Lots
                Return CInt(r)
            Case EnumShareConversionType.By_Dollar_Amount
                r = CDec(Amount) / (Price * q.Multiplier)
            ' An unlisted conversion type keeps the raw amount but still goes through rounding.
            Case Else

        End Select
        Select Case d
            Case garleDor.Abstracts.MarketMath.EnumShareConversionTypeRoundingDirection.Up
                r = RoundUpByDigits(r, Digit)
            Case garleDor.Abstracts.MarketMath.EnumShareConversionTypeRoundingDirection.Down
                r = RoundDownByDigits(r, Digit)
            Case Else
        End Select
        ' With no Up or Down direction, CInt rounds to the nearest integer and sends midpoints to
        ' even, so 33.5 gives 34 and 32.5 gives 32.
        Return CInt(r)
    End Function

#End Region

    ''' <summary>
    ''' Gets the tick calulation factor.
    ''' </summary>
    ''' <param name="e">EnumTickConversionFactor.</param>
    ''' <returns>Long.</returns>
    Public Shared Function GetTickFactor(e As EnumTickConversionFactor) As Long
        ' Ticks in one unit: Seconds gives 10,000 × 1000 = 10,000,000 ticks.
        Return TimeSpan.TicksPerMillisecond * e
    End Function

    ''' <summary>
    ''' Expresses a date as a count of units since 0001-01-01, for example minutes when c is
    ''' Minutes; fractions are kept.
    ''' </summary>
    Public Shared Function DateToValue(e As Date, c As EnumTickConversionFactor) As Decimal
        Return CDec(e.Ticks / GetTickFactor(c))
    End Function
    ''' <summary>
    ''' Raw tick count since 0001-01-01.
    ''' </summary>
    Public Shared Function DateToValue(e As Date) As Decimal
        Return CDec(e.Ticks)
    End Function

    ''' <summary>
    ''' Rise over run from p1 to p2. Equal X values return 0 instead of dividing by zero, so a
    ''' vertical pair reads the same as a horizontal one.
    ''' </summary>
    Public Shared Function GetSlope(p1 As CorrdPoint, p2 As CorrdPoint) As Decimal
        If (p1.X - p2.X) = 0 Then
            Return 0
        Else
            Return (p1.Y - p2.Y) / (p1.X - p2.X)
        End If
    End Function
    ''' <summary>
    ''' Angle in radians from the slope, between −π/2 and π/2; a vertical pair gives 0 through
    ''' GetSlope.
    ''' </summary>
    Public Shared Function GetAngle(p1 As CorrdPoint, p2 As CorrdPoint) As Decimal
        Return CDec(Math.Atan(GetSlope(p1, p2)))
    End Function

    ''' <summary>
    ''' Scales each axis before taking the Euclidean distance, so axes in different units can be
    ''' matched: (0,0) to (3,4) with both multiples 1 gives 5, and with xMultiple 2 gives √(36 + 16)
    ''' ≈ 7.21.
    ''' </summary>
    Public Shared Function GetLineSegmentLength(x1 As Decimal, y1 As Decimal, x2 As Decimal, y2 As Decimal, xMultiple As Integer, yMultiple As Integer) As Decimal
        x1 *= xMultiple
        x2 *= xMultiple
        y1 *= yMultiple
        y2 *= yMultiple

        Dim dx As Decimal = Math.Abs(x1 - x2)
        Dim dy As Decimal = Math.Abs(y1 - y2)
        Return Math.Sqrt((dx ^ 2) + (dy ^ 2))
    End Function

    ''' <summary>
    ''' Signed value of a position; a short position comes out negative.
    ''' </summary>
    Public Shared Function CalulateMarketValue(BasePrice As Decimal, qty As Integer, IsShort As Boolean, Multipler As Decimal) As Decimal
        Return BasePrice * qty * If(IsShort, -1, 1) * Multipler
    End Function

    ''' <summary>
    ''' Defaults to at most 5 and at least 2 decimal places.
    ''' </summary>
    Public Shared Function GetPrecision(ValueToCompare As Decimal) As Integer
        Return GetPrecision(5, ValueToCompare)
    End Function
    Public Shared Function GetPrecision(MaxAccuracy As Integer, ValueToCompare As Decimal) As Integer
        Return GetPrecision(2, MaxAccuracy, ValueToCompare)
    End Function

    ''' <summary>
    ''' Counts the decimal places a value needs after rounding to MaxAccuracy and trimming trailing
    ''' zeros, never fewer than MinAccuracy: 1.234500 gives 4, and 0.5 gives max(2, 1) = 2. Zero and
    ''' negative values return MinAccuracy. The digits are read from the string form, after the
    ''' first period.
    ''' </summary>
    Public Shared Function GetPrecision(MinAccuracy As Integer, MaxAccuracy As Integer, ValueToCompare As Decimal) As Integer
        Dim a As Decimal = Math.Round(ValueToCompare, MaxAccuracy)
        If a > 0 AndAlso a.ToString.Contains(".") Then
            Return Math.Max(MinAccuracy, a.ToString.Substring(a.ToString.IndexOf(".") + 1).TrimEnd("0"c).Length)
        Else
            Return MinAccuracy
        End If
    End Function

    Public Shared Function ValueIsFractional(e As Decimal) As Boolean
        Return e <> Math.Round(e, 0)
    End Function

    ''' <summary>
    ''' Percent change from the first value: 50 to 55 gives 10. A zero start returns 0, and an
    ''' overflow in the division is caught and also gives 0.
    ''' </summary>
    Public Shared Function PercentageChangeNoRounding(BeginingValue As Decimal, Value2 As Decimal) As Decimal
        If BeginingValue = 0 Then Return 0D
        Dim Result As Decimal = (Value2 - BeginingValue)
        Try
            Result = ((Result / BeginingValue) * 100)
        Catch ex As Exception
            Result = 0D
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Same result as PercentageChangeNoRounding, then rounded to two places: 3 to 4 gives 33.33.
    ''' </summary>
    Public Shared Function PercentageChange(BeginingValue As Decimal, Value2 As Decimal) As Decimal
        If BeginingValue = 0 Then Return 0D
        Dim Result As Decimal = (Value2 - BeginingValue)
        Try
            Result = ((Result / BeginingValue) * 100)
        Catch ex As Exception
            Result = 0D
        End Try
        Return Math.Round(Result, 2)
    End Function

    '1 Share of Stock @ $100
    '1 Option Contract of stock @ $100 is actually = 100 shares of stock (each option is = to 100 shares)

    Public Shared Function Cost(Price As Decimal, SharesContracts As Integer, IsOption As Boolean) As Decimal
        Return Price * SharesContracts * If(IsOption, 100, 1)
    End Function

    ''' <summary>
    ''' IsStock False routes to OptionProfit, which scales the stock result by 100.
    ''' </summary>
    Public Shared Function Profit(BeginingValue As Decimal, EndingValue As Decimal, SharesContracts As Integer, IsStock As Boolean) As Decimal
        If IsStock = False Then Return OptionProfit(BeginingValue, EndingValue, SharesContracts)
        Return ProfitStock(BeginingValue, EndingValue, SharesContracts)
    End Function

    ''' <summary>
    ''' Stock Profit, (shares x $ value)
    ''' </summary>
    ''' <param name="BeginingValue">The Beging Value.</param>
    ''' <param name="EndingValue">The Ending Value.</param>
    ''' <param name="Shares">The Shares.</param>
    ''' <returns>System.Decimal.</returns>
    Public Shared Function ProfitStock(BeginingValue As Decimal, EndingValue As Decimal, Shares As Integer) As Decimal
        Return (EndingValue - BeginingValue) * Shares
    End Function

    ''' <summary>
    ''' Determines the profit of an option contracts (100 x shares x $ value)
    ''' </summary>
    ''' <param name="BeginingValue">The beging value.</param>
    ''' <param name="EndingValue">The ending value.</param>
    ''' <param name="Contracts">The contracts.</param>
    ''' <returns>Decimal.</returns>
    Public Shared Function OptionProfit(BeginingValue As Decimal, EndingValue As Decimal, Contracts As Integer) As Decimal

        Return ProfitStock(BeginingValue, EndingValue, Contracts) * 100

    End Function

    ''' <summary>
    ''' Gives where Middle sits between Lower and Upper as a percent, rounded to one decimal: 15 in
    ''' 10..20 gives 50. Values outside the band give less than 0 or more than 100, and an empty
    ''' band gives 0.
    ''' </summary>
    Public Shared Function Bias(Middle As Decimal, Lower As Decimal, Upper As Decimal) As Decimal
        Try
            If (Upper - Lower) = 0 Then Return 0
            Return Math.Round(((Middle - Lower) / (Upper - Lower)), 3) * 100
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Quotient rounded to two places; a zero in either value gives 0.
    ''' </summary>
    Public Shared Function Ratio(v1 As Decimal, v2 As Decimal) As Decimal
        If v2 = 0 OrElse v1 = 0 Then Return 0
        Return Math.Round(v1 / v2, 2)
    End Function

    ''' <summary>
    ''' Midpoint of two bounds; an overflow in the sum is caught and returns 0.
    ''' </summary>
    Public Shared Function Median(Lower As Decimal, Upper As Decimal) As Decimal
        Try
            Return ((Upper + Lower) / 2)
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Text of the smaller value, then the larger one, whatever order they are passed in.
    ''' </summary>
    Public Shared Function Range(v1 As Decimal, v2 As Decimal) As String
        Return String.Format("{0} - {1}", Math.Min(v1, v2), Math.Max(v1, v2))
    End Function
    Public Shared Function Spread(v1 As Decimal, v2 As Decimal) As Decimal
        Return Math.Abs(v1 - v2)
    End Function

#End Region

#Region "Calendar & Time"
    ''' <summary>
    ''' Only the time of day of this date is returned: 08:00, the lower bound that IsMarketHours
    ''' checks.
    ''' </summary>
    Public Shared Function ExtendedHoursStartTime() As TimeSpan
        Return New Date(2000, 1, 1, 8, 0, 0).TimeOfDay
    End Function
    ''' <summary>
    ''' 20:00, the upper bound that IsMarketHours checks.
    ''' </summary>
    Public Shared Function MarketEndTime() As TimeSpan
        Return New Date(2000, 1, 1, 20, 0, 0).TimeOfDay
    End Function

    Public Shared Function IsWeekday(t As Date) As Boolean
        Return Not IsWeekend(t)
    End Function
    Public Shared Function IsWeekend(t As Date) As Boolean
        Return t.DayOfWeek = DayOfWeek.Sunday OrElse t.DayOfWeek = DayOfWeek.Saturday
    End Function

    Public Shared Function GetPreviousTradingDay(CurrentDay As Date, AvoidWeekends As Boolean) As Date
        Return MarketMath.GetPreviousTradingDay(CurrentDay, 1, AvoidWeekends)
    End Function

    ''' <summary>
    ''' Steps back the absolute number of calendar days, then, if asked, keeps stepping back past
    ''' Saturday and Sunday: Monday with 1 lands on Sunday, then Saturday, then Friday. Weekends
    ''' inside the span count as days, and weekends are the only days skipped.
    ''' </summary>
    Public Shared Function GetPreviousTradingDay(CurrentDay As Date, DaysBack As Integer, AvoidWeekends As Boolean) As Date
        CurrentDay = CurrentDay.AddDays(Math.Abs(DaysBack) * -1)
        If AvoidWeekends AndAlso MarketMath.IsWeekend(CurrentDay) Then
            Do While MarketMath.IsWeekend(CurrentDay)
                CurrentDay = CurrentDay.AddDays(-1)
            Loop
        End If
        Return CurrentDay
    End Function

    Public Shared Function GetNextTradingDay(CurrentDay As Date, AvoidWeekends As Boolean) As Date
        Return MarketMath.GetNextTradingDay(CurrentDay, 1, AvoidWeekends)
    End Function

    ''' <summary>
    ''' Forward counterpart: Friday with 1 lands on Saturday, then Sunday, then Monday.
    ''' </summary>
    Public Shared Function GetNextTradingDay(CurrentDay As Date, DaysForward As Integer, AvoidWeekends As Boolean) As Date
        CurrentDay = CurrentDay.AddDays(Math.Abs(DaysForward))
        If AvoidWeekends AndAlso MarketMath.IsWeekend(CurrentDay) Then
            Do While MarketMath.IsWeekend(CurrentDay)
                CurrentDay = CurrentDay.AddDays(1)
            Loop
        End If
        Return CurrentDay
    End Function

    ''' <summary>
    ''' Keeps the date of t and takes 09:30 from IntraDayStartTime; through ChangeTime, the result's
    ''' Kind comes from that time and is Unspecified.
    ''' </summary>
    Public Shared Function GetConvertedToIntraDayStartTime(t As Date) As Date
        Return MarketMath.ChangeTime(t, MarketMath.IntraDayStartTime())
    End Function

    Public Shared Function GetConvertedToIntraDayEndTime(t As Date) As Date
        Return MarketMath.ChangeTime(t, MarketMath.IntraDayEndTime())
    End Function

    ''' <summary>
    ''' Seconds are the finest part copied, so milliseconds are dropped, and Kind comes from
    ''' TimePart rather than DatePart.
    ''' </summary>
    Public Shared Function ChangeTime(ByVal DatePart As Date, ByVal TimePart As Date) As Date
        Return New Date(DatePart.Year, DatePart.Month, DatePart.Day, TimePart.Hour, TimePart.Minute, TimePart.Second, TimePart.Kind)
    End Function

    ''' <summary>
    ''' 09:30 on the day of d; the time and Kind of d are discarded.
    ''' </summary>
    Public Shared Function IntraDayStartTime(d As Date) As Date
        Return New Date(d.Year, d.Month, d.Day, 9, 30, 0)
    End Function

    ''' <summary>
    ''' Callers here read only its time of day, 09:30, or pass it to ChangeTime.
    ''' </summary>
    Public Shared Function IntraDayStartTime() As Date
        Return New Date(2000, 1, 1, 9, 30, 0)
    End Function

    Public Shared Function IntraDayStartTime_TimeOfDay() As TimeSpan
        Return MarketMath.IntraDayStartTime().TimeOfDay
    End Function

    ''' <summary>
    ''' 16:00 on the day of d.
    ''' </summary>
    Public Shared Function IntraDayEndTime(d As Date) As Date
        Return New Date(d.Year, d.Month, d.Day, 16, 0, 0)
    End Function

    Public Shared Function IntraDayEndTime_TimeOfDay() As TimeSpan
        Return MarketMath.IntraDayEndTime().TimeOfDay
    End Function
    Public Shared Function IntraDayEndTime() As Date
        Return New Date(2000, 1, 1, 16, 0, 0)
    End Function

    ''' <summary>
    ''' Current time in EST from TimeZone.GetTime; the parameterless session checks read it.
    ''' </summary>
    Public Shared Function TimeEST() As Date
        Return TimeZone.GetTime(TimeZone.TimeZones.EST)
    End Function

    ''' <summary>
    ''' True between 08:00 and 20:00 but outside 09:30 to 16:00. Both ranges include their bounds,
    ''' so exactly 09:30 and 16:00 count as intraday, not extended. The weekday is not checked.
    ''' </summary>
    Public Shared Function IsExtendedHours(e As Date) As Boolean
        Return IsMarketHours(e) AndAlso Not IsIntraDayHours(e)
    End Function

    Public Shared Function IsMarketHours() As Boolean
        Return IsMarketHours(TimeEST)
    End Function

    Public Shared Function IsStockMarketDayOfTheWeek(e As Date) As Boolean
        Return e.DayOfWeek <> DayOfWeek.Saturday AndAlso e.DayOfWeek <> DayOfWeek.Sunday
    End Function

    ''' <summary>
    ''' Inclusive 08:00 to 20:00 test on the time of day only; the date and day of week are ignored.
    ''' </summary>
    Public Shared Function IsMarketHours(e As Date) As Boolean
        Return MarketMath.ExtendedHoursStartTime <= e.TimeOfDay AndAlso MarketMath.MarketEndTime >= e.TimeOfDay
    End Function

    ''' <summary>
    ''' True at or before 09:30 with no lower bound, so 03:00 also counts.
    ''' </summary>
    Public Shared Function IsPreMarketHours(e As Date) As Boolean
        Return MarketMath.IntraDayStartTime_TimeOfDay >= e.TimeOfDay
    End Function

    ''' <summary>
    ''' True from 16:00 until midnight.
    ''' </summary>
    Public Shared Function IsPostMarketHours(e As Date) As Boolean
        Return MarketMath.IntraDayEndTime_TimeOfDay <= e.TimeOfDay
    End Function

    Public Shared Function IsIntraDayHours(e As Date) As Boolean
        Return MarketMath.IntraDayStartTime_TimeOfDay <= e.TimeOfDay AndAlso MarketMath.IntraDayEndTime_TimeOfDay >= e.TimeOfDay
    End Function

    Public Shared Function IsIntraDayHours() As Boolean
        Return MarketMath.IsIntraDayHours(TimeEST)
    End Function

    ''' <summary>
    ''' Only the Minute fields of d and of the floored current time are compared, as an absolute
    ''' difference, against the interval's length in minutes; hours and dates are not part of the
    ''' test.
    ''' </summary>
    Public Shared Function IsSameInterval(d As Date, current As Date, e As garleDor.Data.HistQuoteDataBaseRequest.EnumBarInterval) As Boolean
        Return CDec(Math.Abs(d.Minute - GetDateTimeByNearestFloorInterval(current, e).Minute)) < garleDor.Data.HistoricalDataPointChain.IntervalToMinutes(e)
    End Function

    ''' <summary>
    ''' Floors to a multiple of the interval's span, counted from 0001-01-01: 10:07 with a 5-minute
    ''' span gives 10:05. The new Date has Kind Unspecified.
    ''' </summary>
    Public Shared Function GetDateTimeByNearestFloorInterval(current As Date, e As garleDor.Data.HistQuoteDataBaseRequest.EnumBarInterval) As Date
        Dim tp As TimeSpan = garleDor.Data.HistoricalDataPointChain.IntervalToTimeSpan(e)
        Dim tr As Decimal = Math.Floor(CDec(current.Ticks / tp.Ticks))
        Return New Date(CLng(tr * tp.Ticks))
    End Function

#Region "Day of Week Month"

    ''' <summary>
    ''' Gets the X day in the current week.
    ''' </summary>
    ''' <param name="dayOfWeek">Day Name.</param>
    ''' <returns>Date.</returns>
    Public Shared Function GetXDayInWeek(dayOfWeek As DayOfWeek) As Date
        Return MarketMath.GetXDayInWeek(Now(), dayOfWeek)
    End Function

    ''' <summary>
    ''' Gets the X day in week based upon stating date.
    ''' </summary>
    ''' <param name="dayOfWeek">Day Name.</param>
    ''' <returns>Date.</returns>
    Public Shared Function GetXDayInWeek(d As Date, dayOfWeek As DayOfWeek) As Date
        ' Weeks start on Sunday (DayOfWeek 0): from a Wednesday (3), Monday (1) is 2 days back and
        ' Saturday (6) is 3 days ahead. The time of day is kept.
        Return d.AddDays((d.DayOfWeek * -1) + dayOfWeek)
    End Function

    ''' <summary>
    ''' Gets the X Week (_1st2nd3rd_Etc) day in the current month for the given date.
    ''' </summary>
    ''' <param name="d">Date for which to gather the current month .</param>
    ''' <param name="dayOfWeek">The day of week.</param>
    ''' <returns>Date.</returns>
    Public Shared Function GetXWeekDayInMonth(d As Date, dayOfWeek As DayOfWeek, _1st2nd3rd_Etc As Integer) As Date
        ' Moves to the first occurrence of dayOfWeek in the month, then adds whole weeks. If the
        ' 1st is a Thursday, Monday is 1 − 4 + 7 = 4 days on, the 5th, and the 3rd Monday is the
        ' 19th. An ordinal past the month's last occurrence runs into the next month.
        d = GetFirstDayOfMonth(d)
        d = d.AddDays(If(d.DayOfWeek > dayOfWeek, dayOfWeek - d.DayOfWeek + 7, dayOfWeek - d.DayOfWeek))
        d = d.AddDays((_1st2nd3rd_Etc - 1) * 7)
        Return d
    End Function
#End Region
#Region "GetFirstDayOfMonth"

    ''' <summary>
    ''' Gets the first day of this month for the current date.  You may pass a date to calculate off of.
    ''' </summary>
    ''' <returns>Date.</returns>
    Public Shared Function GetFirstDayOfMonth() As Date
        Return MarketMath.GetFirstDayOfMonth(Now())
    End Function

    ''' <summary>
    ''' Gets the first day of this month for the given date d.
    ''' </summary>
    ''' <param name="d">Date to get first day of month for.</param>
    ''' <returns>Date.</returns>
    Public Shared Function GetFirstDayOfMonth(d As Date) As Date
        ' The time of day is dropped and Kind becomes Unspecified.
        Return New Date(d.Year, d.Month, 1)
    End Function

#End Region

    ''' <summary>
    ''' Half-open test, with s included and e excluded, on full dates and times rather than on
    ''' months.
    ''' </summary>
    Public Shared Function IsMonthBetweenMonths(df As Date, s As Date, e As Date) As Boolean
        Return df >= s AndAlso df < e
    End Function

#End Region
#Region "Trading Prices"

    Public Shared Function GetOffsetPrice(BasePrice As Decimal, Offset As Decimal, Unit As garleDor.Enums.EnumAmountUnit, q As Quote) As Decimal
        Return GetOffsetPrice(BasePrice, Offset, Unit, q.MinTick)
    End Function
    ''' <summary>
    ''' Returns the offset amount alone, not BasePrice plus it. Percentage: 200 with 1.5 gives 3,
    ''' computed through Double. Ticks: 4 ticks of 0.25 give 1. Any other unit takes Offset as a
    ''' price amount.
    ''' </summary>
    Public Shared Function GetOffsetPrice(BasePrice As Decimal, Offset As Decimal, Unit As garleDor.Enums.EnumAmountUnit, MinTick As Decimal) As Decimal

        Select Case Unit
            Case garleDor.Enums.EnumAmountUnit.Percentage : Return CDec(CDbl(BasePrice * Offset) * 0.01)
            Case garleDor.Enums.EnumAmountUnit.Ticks : Return Offset * MinTick
            Case Else : Return Offset
        End Select

    End Function

#End Region

    ''' <summary>
    ''' Sum of each value times its weight, over the sum of the weights: values 10 and 20 with
    ''' weights 1 and 3 give (10 + 60) / 4 = 17.5. Weights summing to 0 give 0. Values and weights
    ''' are paired by index over the count of values.
    ''' </summary>
    Public Shared Function WeightedAverage(values As IEnumerable(Of Decimal), weights As IEnumerable(Of Decimal)) As Decimal
        Dim total As Decimal
        Dim TotalWeights As Decimal = weights.Sum
        If TotalWeights = 0D Then Return 0D
        For I = 0 To values.Count - 1
            total = total + (values(I) * weights(I))
        Next
        Return total / TotalWeights
    End Function

    ''' <summary>
    ''' Builds evenly stepped weights starting at Item1: three values with (1, 3) get weights 1, 2
    ''' and 3. The step is the absolute gap, so the weights always climb from Item1, and (3, 1)
    ''' gives 3, 4 and 5. A single value gets the weight Item1.
    ''' </summary>
    Public Shared Function WeightedAverage(values As IEnumerable(Of Decimal), Range As Tuple(Of Decimal, Decimal)) As Decimal
        Dim IncrementWeight As Decimal = Math.Abs(Range.Item1 - Range.Item2) / Math.Max(values.Count - 1, 1)
        Dim Weights As New List(Of Decimal)
        For I = 0 To values.Count - 1
            Weights.Add(Range.Item1 + (IncrementWeight * I))
        Next

        Return MarketMath.WeightedAverage(values, Weights)
    End Function

    Public Shared Function GetPriceValue(Unit As garleDor.Enums.EnumAmountUnitSimple, Amount As Decimal, q As Quote) As Decimal
        Return MarketMath.GetPriceValue(Unit, Amount, q.MinTick, q.Multiplier)
    End Function

    ''' <summary>
    ''' Ticks are converted to money: 4 ticks of 0.25 with multiplier 50 give 50. Any other unit is
    ''' already a price amount.
    ''' </summary>
    Public Shared Function GetPriceValue(Unit As garleDor.Enums.EnumAmountUnitSimple, Amount As Decimal, MinTick As Decimal, TickMultiplier As Decimal) As Decimal
        Select Case Unit
            Case garleDor.Enums.EnumAmountUnitSimple.Ticks : Return Amount * MinTick * TickMultiplier
            Case Else : Return Amount
        End Select
    End Function

#Region "Live Market Values"

#End Region


End Class

End Namespace
