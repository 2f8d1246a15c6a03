' Holds one symbol's series of price bars in a concurrent queue, oldest at the head, and keeps it
' within DataPointLimit by dropping bars from the head. Bars arrive in bulk from a DataTable, XML,
' another chain or AddRange, or one quote at a time through Append. Append snaps each quote's time
' to a BarInterval boundary and either opens a new bar or folds the price into the last one. The
' private totalVolume and _IsPopulating state tie Add, AddRange, Load and Append together: bulk
' loading raises the populating flag, which stops Append and keeps bulk bars out of the running
' quote volume.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports garleDor.Abstracts
Imports garleDor.Data

Namespace Data
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
<Serializable>
Public NotInheritable Class HistoricalDataPointChain
    Inherits SubscriptionObject
    Implements Interfaces.IReportSystemStateItem
    Implements Interfaces.IReportHealth

    Private Created As Date = Now
    ''' <summary>
    ''' LastAppended and LastAdded start one minute before Created, so IsHealthy stays false until
    ''' Append has opened a bar.
    ''' </summary>
    Private LastAppended As Date = Now.AddMinutes(-1)
    Private LastAdded As Date = Now.AddMinutes(-1)
    ''' <summary>
    ''' Each table row becomes one bar. Only fields with an entry in DatapointMapping are set, from
    ''' the column index it maps to. Every bar goes through Add while not populating, so all row
    ''' volumes add to totalVolume and only the last DataPointLimit rows are kept.
    ''' </summary>
    Public Sub New(t As DataTable, DatapointMapping As Dictionary(Of HistoricalDataPoint.EnumHistoricalDatapointFields, Integer))
        'load data from a datatable
        'to prevent corrupting data in the historical datapoints 
        Dim h As HistoricalDataPoint = New HistoricalDataPoint
        ' Rows are read late-bound as Object, so drv(index) reads a column value by its position.
        For Each drv As Object In t.Rows
            h = New HistoricalDataPoint
            For Each e As Object In [Enum].GetValues(HistoricalDataPoint.EnumHistoricalDatapointFields.Close.GetType)
                If DatapointMapping.ContainsKey(CInt(e)) Then
                    h.SetPropertyByName(e.ToString, drv(DatapointMapping(CInt(e))))
                End If
            Next
            Add(h)
        Next
    End Sub

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Takes the identifying settings from the request; the chain starts with no bars.
    ''' </summary>
    Public Sub New(e As HistQuoteDataBaseRequest)
        ID = e.ID
        Symbol = e.Quote.symbol
        type = e.Type
        DataOwnerKey = e.DataOwnerKey
        BarInterval = e.Interval
        AppendsQuoteData = e.AppendsQuoteData
        DataSourceContext.CopyFrom(e.DataSourceContext)
    End Sub
    ''' <summary>
    ''' Add trims to this limit after each enqueue. With the default of 400, a 401st bar pushes out
    ''' the oldest one.
    ''' </summary>
    Public DataPointLimit As Integer = 400

    Public Event BeforeAddRange()
    Public Event AddRangeComplete()
    Public Event BeforeClear()
    Public Event AfterClear()

    ''' <summary>
    ''' The argument is cast directly, so a value that is not a HistoricalDataPointChain throws
    ''' instead of returning False.
    ''' </summary>
    Public Overrides Function IsTheSame(e As BaseAbstract) As Boolean
        Return CommonShared.StringEquals(DirectCast(e, HistoricalDataPointChain).ID, ID)
    End Function
    Public Overloads Function IsTheSame(e As HistQuoteDataBaseRequest) As Boolean
        Return CommonShared.StringEquals(e.ID, ID)
    End Function
    Public Event UpdateComplete()
    Public Event AfterQuoteAppended(ByVal q As Quote)
    Public Event AfterQuoteUpdated(ByVal q As Quote)
    Private _Data As New ConcurrentQueue(Of HistoricalDataPoint)
    Public ReadOnly Property Data As ConcurrentQueue(Of HistoricalDataPoint)
        Get
            Return _Data
        End Get
    End Property
    ''' <summary>
    ''' Walks the queue by position, comparing each bar with Equals. Any exception during the walk
    ''' is swallowed and -1 is returned, including when no bar matches.
    ''' </summary>
    Public Function IndexOf(e As HistoricalDataPoint) As Integer
        'protects against hitting an enumerated member or out of range exception with changes to array
        Try
            Dim i As Integer
            Do Until i > Data.Count
                If Data.ElementAtOrDefault(i).Equals(e) Then
                    Return i
                End If
                i += 1
            Loop
        Catch
        End Try
        Return -1
    End Function
    Property DataReturnedInvalid As Boolean = False
    ''' <summary>
    ''' The copy is made through the XML round trip of Save and Load.
    ''' </summary>
    Public Overrides Function CopyUsingBinary() As Object
        Return CopyUsingXML()
    End Function

    Public Property ID As String

    Public Property Symbol As String

    Public Property type As Quote.Enumtype = Quote.Enumtype.EQ

    Public Property AppendsQuoteData As Boolean

    Public Property BarInterval As HistQuoteDataBaseRequest.EnumBarInterval = HistQuoteDataBaseRequest.EnumBarInterval._5_Minute
    ''' <summary>
    ''' Counts whole bars forward from 9:30. For example, 6 candles of a 5-minute interval give
    ''' 10:00.
    ''' </summary>
    Public Shared Function ConvertCandleToTime(CandlesFromMarketOpen As Integer, i As HistQuoteDataBaseRequest.EnumBarInterval) As TimeSpan
        'this proc assumes there has been valid market data with 390 trading minutes that day
        Dim DtMarketOpen = New Date(2000, 1, 1, 9, 30, 0)
        DtMarketOpen = DtMarketOpen.AddMinutes(CandlesFromMarketOpen * IntervalToMinutes(i))
        Return DtMarketOpen.TimeOfDay
    End Function

    ''' <summary>
    ''' Enum values from 501 to 549 are read as seconds (i - 500), and every other value as minutes.
    ''' For example, 515 gives 15 seconds and 60 gives 60 minutes.
    ''' </summary>
    Public Shared Function IntervalToTimeSpan(e As HistQuoteDataBaseRequest.EnumBarInterval) As TimeSpan
        'converts return values of enum to timespan
        Dim i As Integer = CInt(e)
        If i > 500 AndAlso i < 550 Then
            Return New TimeSpan(0, 0, i - 500)
        End If
        Return New TimeSpan(0, i, 0)
    End Function
    Public Shared Function IntervalToMinutes(e As HistQuoteDataBaseRequest.EnumBarInterval) As Decimal
        Return New Decimal(IntervalToTimeSpan(e).TotalMinutes)
    End Function
    Public Shared Function IntervalToTicks(e As HistQuoteDataBaseRequest.EnumBarInterval) As Decimal
        Return New Decimal(IntervalToTimeSpan(e).Ticks)
    End Function
    ''' <summary>
    ''' The target interval must be at least as long as the current one. For example, 1-minute bars
    ''' can become 5-minute bars, but not the reverse.
    ''' </summary>
    Public Function CanConvertToTimeinterval(e As HistQuoteDataBaseRequest.EnumBarInterval) As Boolean
        'datapoints can be consolidated into a higher value, but can not be broken down
        Return IntervalToTicks(BarInterval) <= IntervalToTicks(e)
    End Function
    ''' <summary>
    ''' The new chain gets this chain's context, the new interval, a rewritten ID and a fresh GUID.
    ''' When the interval cannot be reached, it is returned with no bars.
    ''' </summary>
    Public Function ConvertTo(e As HistQuoteDataBaseRequest.EnumBarInterval) As HistoricalDataPointChain
        Dim n As New HistoricalDataPointChain
        'save creates a copy without the dataset, loading the new object it increases memory performance
        n.Load(SaveWithoutData)
        n.BarInterval = e
        n.UpdateIDInterval(e)
        n.ReIssueGUID()
        If CanConvertToTimeinterval(e) Then
            'convert to timeinterval: each new bar takes as many bars as fit in its interval
            Dim barsEach As Integer = CInt(IntervalToTicks(e) / IntervalToTicks(BarInterval))
            For i As Integer = 0 To Data.Count - 1 Step barsEach
                n.Add(New HistoricalDataPoint(Data.Skip(i).Take(barsEach).ToList))
            Next
        End If
        Return n
    End Function
    Public Overrides Function CompareTo(o As BaseAbstract) As Integer
        ' Orders chains by ID, ignoring case, under the invariant culture.
        Return String.Compare(ID, DirectCast(o, HistoricalDataPointChain).ID, StringComparison.InvariantCultureIgnoreCase)
    End Function
    Public Function CanAppend(ByVal q As Quote) As Boolean
        ' A quote qualifies only when the chain appends quotes, the symbols match and the last
        ' trade is positive.
        Return If(AppendsQuoteData, CommonShared.StringEquals(Symbol, q.symbol) AndAlso q.lastTrade > 0, False)
    End Function
    <Display([Description]:="Specifies the object has been populated with live market data.", AutoGenerateField:=False)>
    <Bindable(False)>
    ReadOnly Property IsDataReady As Boolean
        Get
            ' The attributes keep this property out of generated UI fields and out of data
            ' binding.
            Return Data.Count > 0
        End Get
    End Property
    ''' <summary>
    ''' Copies only the identifying settings; the bars are left unchanged.
    ''' </summary>
    Public Sub CopyContext(e As HistoricalDataPointChain)
        ID = e.ID
        Symbol = e.Symbol
        type = e.type
        DataOwnerKey = e.DataOwnerKey
        BarInterval = e.BarInterval
        AppendsQuoteData = e.AppendsQuoteData
        DataSourceContext.CopyFrom(e.DataSourceContext)
    End Sub
    Public Sub TrimDataPointsToLimit()
        TrimDataPointsToLimit(DataPointLimit)
    End Sub
    ''' <summary>
    ''' Removes from the head, so the oldest bars go first. For example, 403 bars with a limit of
    ''' 400 lose their 3 oldest.
    ''' </summary>
    Public Sub TrimDataPointsToLimit(Limit As Integer)
        Do While Data.Count > Limit
            RemoveAt(0)
        Loop
    End Sub

    ''' <summary>
    ''' Running total of the cumulative volume last seen on a quote. Append measures each quote's
    ''' new volume against it.
    ''' </summary>
    Private totalVolume As UInt64
    Public Sub Add(e As HistoricalDataPoint)
        Try
            If e.Volume < 0 Then e.Volume = 0
            ' Negative volume is clamped first because adding it to an unsigned total would
            ' overflow. Bars loaded by Load or AddRange leave the quotes' running total alone.
            If Not _IsPopulating Then totalVolume += e.Volume
        Catch
        End Try
        Data.Enqueue(e)
        If Data.Count > DataPointLimit Then
            TrimDataPointsToLimit(DataPointLimit)
        End If
    End Sub
    ''' <summary>
    ''' Handler exceptions from both events are swallowed. An exception part way through the items
    ''' stops the rest from being added, but the populating flag is still lowered afterwards.
    ''' </summary>
    Public Sub AddRange(e As IEnumerable(Of HistoricalDataPoint))
        Try
            RaiseEvent BeforeAddRange()
        Catch ex As Exception
        End Try
        _IsPopulating = True
        Try
            For Each h In e
                Add(h)
            Next
        Catch
        End Try
        _IsPopulating = False
        Try
            RaiseEvent AddRangeComplete()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only the first and last bars are compared with the range. When both fall inside, every bar
    ''' is copied. Otherwise, bars dated from starting through ending inclusive are kept and Nothing
    ''' entries are skipped.
    ''' </summary>
    Public Sub AddRange(p As HistoricalDataPointChain, starting As Date, ending As Date)
        If p.Data.Count <> 0 Then
            Dim FirstDate = p.Data.First.Date
            Dim LastDate = p.Data.Last.Date
            If FirstDate >= starting AndAlso LastDate <= ending Then
                'point in time chain is entirely within dates
                AddRange(p.Data)
            Else
                AddRange(p.Data.ToList.Where(Function(k) k IsNot Nothing AndAlso k.Date >=
                                             starting AndAlso k.Date <= ending).ToList) 'add the points between the starting and ending dates
            End If
        End If
    End Sub

    ''' <summary>
    ''' Subscribes to the source's owner key, then replaces all bars with copies of the source's
    ''' queue entries.
    ''' </summary>
    Public Sub Update(e As HistoricalDataPointChain)
        'this sub will not work with an apps quotedata
        Subscribe(e.DataOwnerKey)
        Clear()
        AddRange(e.Data)
        RaiseEvent UpdateComplete()
    End Sub
    ''' <summary>
    ''' Every child element is read as a bar. An exception stops reading the remaining elements, and
    ''' the populating flag is lowered either way.
    ''' </summary>
    Public Overrides Sub Load(e As XElement)
        MyBase.Load(e)
        Clear()
        _IsPopulating = True
        Try
            For Each x As XElement In e.Elements
                Add(New HistoricalDataPoint(x))
            Next
        Catch
        End Try
        _IsPopulating = False
    End Sub
    ''' <summary>
    ''' Gives only the base object's XML, with no bar elements, which ConvertTo uses to copy context
    ''' cheaply.
    ''' </summary>
    Public Function SaveWithoutData() As XElement
        Return MyBase.Save()
    End Function
    Public Overrides Function Save() As XElement
        Dim e As XElement = MyBase.Save
        For Each q In Data
            ' A failing bar, such as a Nothing one, is left out; the bars after it are still written.
            Try
                e.Add(q.Save())
            Catch
            End Try
        Next
        Return e
    End Function
    Public ReadOnly Property IsPopulating As Boolean
        Get
            Return _IsPopulating
        End Get
    End Property
    Private _IsPopulating As Boolean

#Region "quote updates"

    Public Sub Append(ByVal q As Quote)
        'called by appending quote handlers
        If _IsPopulating Then Exit Sub
        ' PriceBasis picks which of the quote's prices feeds the bar.
        Dim TruePrice As Decimal = q.GetPriceFromPriceType(PriceBasis)
        If AppendsQuoteData AndAlso TruePrice > 0 Then
            Dim DtNowSnap As Date = GetSnapPoint(q.DateTime)
            'determine volume since last candle
            Dim VolumeTraded As ULong = q.totalVolume
            Try
                VolumeTraded = If(q.totalVolume = 0, CDec(0), Math.Abs(CDec(q.totalVolume - totalVolume)))
            Catch
            End Try

            ' With no stored total (after Clear or at start) or outside intraday hours, there is
            ' no baseline, so no volume is credited.
            If totalVolume = 0 OrElse Not MarketMath.IsIntraDayHours Then
                VolumeTraded = 0
            End If
            Dim nCount = Data.Count
            Dim lastDate As Date
            'Analyze aggregation status
            Dim AddCandle As Boolean
            Dim p As HistoricalDataPoint = Nothing
            If nCount > 0 Then
                p = Data.Last
            End If
            If nCount > 0 AndAlso p IsNot Nothing Then
                lastDate = p.Date
            Else
                lastDate = DtNowSnap
            End If
            ' A quote that snaps earlier than the last bar is moved onto that bar, so late quotes
            ' never open a bar out of order.
            If nCount > 0 AndAlso DtNowSnap < lastDate AndAlso p IsNot Nothing Then
                DtNowSnap = p.Date
            End If
            ' For example, with 5-minute bars a quote at 10:07:30 snaps to 10:05. If the last bar
            ' is dated 10:05, that bar is updated; a quote at 10:10:02 opens a 10:10 bar instead.
            AddCandle = If(nCount > 0, Not CommonShared.IsSameDateTime(lastDate, DtNowSnap), True)
            LastAppended = Now
            If AddCandle Then
                LastAdded = LastAppended
                ' A new bar opens with all four prices equal to the quote price.
                Add(New HistoricalDataPoint(TruePrice, TruePrice, TruePrice, TruePrice, VolumeTraded, DtNowSnap))
                totalVolume = q.totalVolume
                RaiseEvent AfterQuoteAppended(q)
            Else
                Dim lastBar As HistoricalDataPoint = Data.Last
                lastBar.AddVolume(CLng(VolumeTraded))
                lastBar.High = Math.Max(lastBar.High, CDbl(TruePrice))
                lastBar.Low = Math.Min(lastBar.Low, CDbl(TruePrice))
                lastBar.Close = CDbl(TruePrice)
                ' The baseline moves to the quote's total in both branches, so the next quote
                ' credits only volume traded after this one.
                totalVolume = q.totalVolume
                RaiseEvent AfterQuoteUpdated(q)
            End If
        End If
    End Sub
#End Region

#Region "Sorting and snapping methods"
    ''' <summary>
    ''' Snaps the time given by MarketMath.TimeEST to the current bar boundary.
    ''' </summary>
    Private Function TimeNowSnap() As Date
        Return GetSnapPoint(MarketMath.TimeEST)
    End Function
    Public Function GetSnapPoint(ByVal d As Date) As Date
        Return GetSnapPoint(d, BarInterval)
    End Function
    ''' <summary>
    ''' Subtracts the remainder of the ticks divided by the interval length and keeps the Kind. Tick
    ''' zero is a midnight, so intervals that divide a day align to clock times. For example,
    ''' 10:07:30 with a 5-minute interval becomes 10:05:00.
    ''' </summary>
    Public Shared Function GetSnapPoint(ByVal d As Date, i As HistQuoteDataBaseRequest.EnumBarInterval) As Date
        'Used for sorting and aggregating data across synchronized boundries
        'converts date to point in time base on barinterval using modulus math
        Dim nRemainder As Long = d.Ticks Mod IntervalToTimeSpan(i).Ticks
        Return New Date(d.Ticks - nRemainder, d.Kind)
    End Function
#End Region
#Region "price data provider"
    ''' <summary>
    ''' When reading volumes fails, one zero per bar is returned, so the array length still matches
    ''' the other series.
    ''' </summary>
    Public Function VolumeValues() As Double()
        Try
            Return Data.Select(Function(r) CDbl(r.Volume)).ToArray
        Catch
            Return Data.Select(Function(r) CDbl(0)).ToArray
        End Try
    End Function
    Public Function MedianValues() As Double()
        ' Midpoint of each bar. For example, a high of 10 and a low of 8 give 9.
        Return Data.Select(Function(r) (r.High + r.Low) / 2).ToArray
    End Function
    Public Function HighValues() As Double()
        Return Data.Select(Function(r) r.High).ToArray
    End Function
    Public Function OpenValues() As Double()
        Return Data.Select(Function(r) r.Open).ToArray
    End Function
    Public Function LowValues() As Double()
        Return Data.Select(Function(r) r.Low).ToArray
    End Function
    Public Function CloseValues() As Double()
        Return Data.Select(Function(r) r.Close).ToArray
    End Function
    Enum EmumValueType
        Low_Prices
        High_Prices
        Closing_Prices
        Opening_Prices
        Median_Prices
    End Enum
    ''' <summary>
    ''' Returns Nothing for a value with no case.
    ''' </summary>
    Public Function GetPriceValues(e As EmumValueType) As Double()
        Select Case e
            Case EmumValueType.High_Prices
                Return HighValues()
            Case EmumValueType.Low_Prices
                Return LowValues()
            Case EmumValueType.Closing_Prices
                Return CloseValues()
            Case EmumValueType.Opening_Prices
                Return OpenValues()
            Case EmumValueType.Median_Prices
                Return MedianValues()
        End Select
        Return Nothing
    End Function
#End Region
#Region "cut and paste methods"
    ''' <summary>
    ''' Removes bars dated strictly after e. Each removal that is not at the head rebuilds the
    ''' queue.
    ''' </summary>
    Public Sub TruncateAfter(ByVal e As Date)
        If Data.Count = 0 Then Exit Sub
        Data.Where(Function(c) c IsNot Nothing AndAlso c.Date > e).ToList.ForEach(AddressOf Remove)
    End Sub
    Public Sub TruncateBefore(e As Date)
        If Data.Count = 0 Then Exit Sub
        Data.Where(Function(c) c IsNot Nothing AndAlso c.Date < e).ToList.ForEach(AddressOf Remove)
    End Sub

#End Region
#Region "Bar Interval functions"

    ''' <summary>
    ''' The ID is rebuilt from its first, third and fourth underscore-separated parts, with the last
    ''' two read as tick counts of dates, plus the new interval. VB treats an empty ID as equal to
    ''' Nothing, so empty IDs are left unchanged.
    ''' </summary>
    Private Sub UpdateIDInterval(i As HistQuoteDataBaseRequest.EnumBarInterval)
        If ID <> Nothing Then
            Dim parts() As String = ID.Split("_")
            ID = HistQuoteDataBaseRequest.GetID(parts(0), i, New Date(CLng(parts(2))), New Date(CLng(parts(3))))
        End If
    End Sub
    Public Function CompressToSingleDataPoint() As HistoricalDataPoint
        Return New HistoricalDataPoint(Data.ToList)
    End Function
    ''' <summary>
    ''' Checks hours only. For example, a first bar at 9:30 and a last bar at 16:00 pass, while a
    ''' last bar at 15:55 fails.
    ''' </summary>
    Public Function IsFullTradingDay() As Boolean
        If Data.Count < 2 Then Return False
        Dim tsFirst As TimeSpan = Data.First.Date.TimeOfDay
        Dim tsLast As TimeSpan = Data.Last.Date.TimeOfDay
        Return tsFirst.Hours <= 9 AndAlso tsLast.Hours >= 16
    End Function
#End Region
    Public Function CanUseChart() As Boolean
        Return DataReturnedInvalid = False AndAlso IsDataReady
    End Function
#Region "Legacy Cut Paste Object List Code"
    ''' <summary>
    ''' When AmountToTruncate is at least the bar count, the whole chain is cleared through Clear,
    ''' with its events.
    ''' </summary>
    Public Sub Truncate(AmountToTruncate As Integer)
        'removes candles from the end of the collection
        If AmountToTruncate < 1 Then Exit Sub
        If Data.Count > AmountToTruncate Then
            For i As Integer = 0 To AmountToTruncate - 1
                RemoveAt(Data.Count - 1)
            Next
        Else
            Clear()
        End If
    End Sub
#End Region
#Region "Standard Data Methods"

    ''' <summary>
    ''' Matches by reference. The rebuild assigns a new queue to _Data, so code still holding the
    ''' old queue from Data keeps seeing the removed bar.
    ''' </summary>
    Public Sub Remove(e As HistoricalDataPoint)
        Dim head As HistoricalDataPoint = Nothing
        Try
            ' The head (where trimming and Clear remove) is dequeued; any other bar is left out of a new queue.
            If Data.TryPeek(head) AndAlso head Is e Then
                Data.TryDequeue(head)
            Else
                _Data = New ConcurrentQueue(Of HistoricalDataPoint)(Data.Where(Function(d) d IsNot e))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub RemoveAt(index As Integer)
        ' Data(index) is resolved through ElementAtOrDefault, and any exception from the removal
        ' is swallowed.
        Try : Remove(Data(index)) : Catch ex As Exception : End Try
    End Sub
#End Region
    Public Function GetSystemStateReportItem() As Abstracts.SystemStateReportItem Implements Interfaces.IReportSystemStateItem.GetSystemStateReportItem
        Dim ssState As New SystemStateReportItem("Historical Chain")

        ssState.Add(New SystemStateReportItem("Symbol", Symbol))
        ssState.Add(New SystemStateReportItem("ID", ID))
        ssState.Add(New SystemStateReportItem("Data Owner Key", DataOwnerKey))
        ssState.Add(New SystemStateReportItem("Interval", BarInterval.ToString))
        ssState.Add(New SystemStateReportItem("Candles", Data.Count))
        ssState.Add(New SystemStateReportItem("Appends Quote Data", AppendsQuoteData))
        ssState.Add(New SystemStateReportItem("Created", SystemStateReportItem.FormatDate(Created)))

        ssState.Add(New SystemStateReportItem("Last Appended", SystemStateReportItem.FormatDate(LastAppended)))
        ssState.Add(New SystemStateReportItem("Last Added", SystemStateReportItem.FormatDate(LastAdded)))
        ssState.Add(New SystemStateReportItem("Healthy", IsHealthy()))

        Return ssState
    End Function

    ''' <summary>
    ''' LastAdded only moves when Append opens a bar, so this reports whether live quotes have
    ''' produced at least one bar since creation.
    ''' </summary>
    Public Function IsHealthy() As Boolean Implements Interfaces.IReportHealth.IsHealthy
        Return LastAdded > Created
    End Function

    Public Function ToPoints(e As HistoricalDataPoint.EnumPricePointType) As List(Of PointF)
        If Data.Count > 0 Then Return Data.Select(Function(p) p.ToPoint(e)).ToList
        Return New List(Of PointF)
    End Function
    ''' <summary>
    ''' Scans for the first date that falls below the one before it. Only then does it stable-sort
    ''' by date and reload. The reload clears totalVolume and raises the Clear and AddRange events.
    ''' </summary>
    Public Sub ApplyDataIntegrityCheck()
        'newer dataframework will maintain a time sorted list
        If IsDataReady = False Then Exit Sub
        Dim LastDateValue As Date
        Dim IsFirstValue As Boolean = True
        Dim IsOutOfOrder As Boolean
        For Each e In Data
            If IsFirstValue = False AndAlso e.Date < LastDateValue Then
                IsOutOfOrder = True
                Exit For
            End If
            IsFirstValue = False
            LastDateValue = e.Date
        Next
        If IsOutOfOrder = True Then
            Dim sorted = (From p In Data Order By p.Date).ToList
            Clear()
            AddRange(sorted)
        End If
    End Sub
    ''' <summary>
    ''' The running volume is reset, so the next Append has no baseline and credits no volume to its
    ''' bar.
    ''' </summary>
    Public Sub Clear()
        Try : RaiseEvent BeforeClear() : Catch : End Try
        Try
            totalVolume = 0

            Do While Not _Data.IsEmpty
                RemoveAt(0)
            Loop
        Catch
        End Try
        Try : RaiseEvent AfterClear() : Catch : End Try


    End Sub
    ''' <summary>
    ''' Copies the dataset without events.  It allows the chain to be cleared and loaded without modifying the properties of the host object
    ''' </summary>
    ''' <param name="h">The chain to load from</param>
    Public Sub LoadFrom(h As HistoricalDataPointChain)
        ' Bars are appended after any existing ones, and the same bar objects are shared with h.
        _IsPopulating = True
        Try
            For Each q In h.Data
                Add(q)
            Next
        Catch
        End Try
        _IsPopulating = False
    End Sub

    ''' <summary>
    ''' Selects which quote price Append records.
    ''' </summary>
    Public PriceBasis As CommonShared.EnumQuotePriceType

End Class
End Namespace
