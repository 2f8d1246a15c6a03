' Holds an in-memory, bindable list of TimeSalesItem records for one symbol and bar interval,
' identified by an ID and built from a HistQuoteDataBaseRequest. Items enter through Add, either
' directly or via the bulk paths AddRange, LoadFrom, Load and Update. Those bulk paths set the
' shared IsPopulating flag while they run, and AddRange, Update and Clear also raise before/after
' events around their work. Save and Load write the items to XML and read them back after the base
' object's own data. Date-based and count-based truncation, readiness checks and health checks all
' read the same Data collection. The health check compares the last add time with the creation
' time.
Imports garleDor.Abstracts
Imports garleDor.Interfaces
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports SelvinorSoftware.Collections.Advanced
Imports System.Xml.Linq

Namespace Data
    ''' <summary>
    ''' This data container does not have ReportsAllChanges because it contains massive
    ''' amounts of data that would strain the Collector unnecessarily.  
    ''' 
    ''' Do not invoke ReportChange from this data container.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable, System.Runtime.InteropServices.ComVisible(True), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
    Public NotInheritable Class TimeSalesItemChain
        Inherits SubscriptionObject

        Implements IReportSystemStateItem
        Implements IReportHealth

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Copies identity, owner key, interval, append flag and source context from the request,
        ''' so a chain created for a request carries that request's ID.
        ''' </summary>
        Public Sub New(e As HistQuoteDataBaseRequest)
            ID = e.ID
            Symbol = e.Quote.symbol
            Me.DataOwnerKey = e.DataOwnerKey
            Me.BarInterval = e.Interval
            Me.AppendsQuoteData = e.AppendsQuoteData
            DataSourceContext.CopyFrom(e.DataSourceContext)
        End Sub

        Public Event BeforeAddRange()
        Public Event AddRangeComplete()
        Public Event BeforeClear()
        Public Event AfterClear()

        Public Overloads Overrides Function IsTheSame(e As BaseAbstract) As Boolean
            ' CType throws for an argument that is not a TimeSalesItemChain. Equality is decided
            ' by ID alone.
            Return CommonShared.StringEquals(CType(e, TimeSalesItemChain).ID, Me.ID)
        End Function

        Public Event UpdateComplete()
        Public Event AfterQuoteAppended(q As Quote)
        Public Event AfterQuoteUpdated(q As Quote)

        Private Created As Date = Now
        Private LastAppended As Date = Now.AddMinutes(-1)
        ''' <summary>
        ''' Both stamps start a minute in the past. LastAdded is moved to Now by every Add, which is
        ''' what IsHealthy and the state report read.
        ''' </summary>
        Private LastAdded As Date = Now.AddMinutes(-1)

        Private _Data As New MTObservableCollection(Of TimeSalesItem)
        ''' <summary>
        ''' Supports quick binding access
        ''' </summary>
        Public ReadOnly Property Data As MTObservableCollection(Of TimeSalesItem)
            Get
                Return _Data
            End Get
        End Property

        Private _DataReturnedInvalid As Boolean
        Public Property DataReturnedInvalid As Boolean
            Get
                Return _DataReturnedInvalid
            End Get
            Set(ByVal value As Boolean)
                _DataReturnedInvalid = value
            End Set
        End Property

        Public Overrides Function CopyUsingBinary() As Object
            Return CopyUsingXML()
        End Function

        Private _ID As String
        ''' <summary>
        ''' If set during construction we can use ID as internal collect mapping.
        ''' </summary>
        Public Property ID As String
            Get
                Return _ID
            End Get
            Set(ByVal value As String)
                _ID = value
            End Set
        End Property

        Private _Symbol As String
        Public Property Symbol As String
            Get
                Return _Symbol
            End Get
            Set(ByVal value As String)
                _Symbol = value
            End Set
        End Property

        Private _AppendsQuoteData As Boolean
        Public Property AppendsQuoteData As Boolean
            Get
                Return _AppendsQuoteData
            End Get
            Set(value As Boolean)
                _AppendsQuoteData = value
            End Set
        End Property

        Private _BarInterval As HistQuoteDataBaseRequest.EnumBarInterval = HistQuoteDataBaseRequest.EnumBarInterval._1_Minute
        Public Property BarInterval As HistQuoteDataBaseRequest.EnumBarInterval
            Get
                Return _BarInterval
            End Get
            Set(value As HistQuoteDataBaseRequest.EnumBarInterval)
                _BarInterval = value
            End Set
        End Property

        Public Overrides Function CompareTo(o As BaseAbstract) As Integer
            ' Orders chains by ID, ignoring case, under the invariant culture.
            Return String.Compare(ID, CType(o, TimeSalesItemChain).ID, StringComparison.InvariantCultureIgnoreCase)
        End Function

        Public Function CanAppend(q As Quote) As Boolean
            If AppendsQuoteData Then
                ' A quote qualifies only with a matching symbol and a positive last trade; for
                ' example, a lastTrade of 0 is always rejected.
                Dim Valid As Boolean = CommonShared.StringEquals(Symbol, q.symbol) AndAlso q.lastTrade > 0
                ' On an empty chain, the quote must also fall in intraday hours, so the first item
                ' cannot come from outside the session. Once any item exists, only symbol and
                ' price are checked.
                If Me.Data.Count = 0 Then
                    Return Valid AndAlso MarketMath.IsIntraDayHours(q.DateTime)
                Else
                    Return Valid
                End If
            Else
                Return False
            End If
        End Function

        <Display(Description:="Specifies the object has been populated with live market data.", AutoGenerateField:=False), Bindable(False)>
        Public ReadOnly Property IsDataReady As Boolean
            Get
                Return Me.Data.Count > 0
            End Get
        End Property

        Public Overloads Sub Add(e As TimeSalesItem)
            Me.Data.Add(e)
            ' Each add refreshes LastAdded, so any bulk path that goes through Add also marks the
            ' chain healthy.
            LastAdded = Now
        End Sub

        Public Overloads Sub AddRange(e As IEnumerable(Of TimeSalesItem))
            ' Handler exceptions are swallowed so a failing subscriber cannot stop the range from
            ' being added.
            Try
                RaiseEvent BeforeAddRange()
            Catch ex As Exception

            End Try

            ' IsPopulating stays true for the whole loop, letting observers tell bulk loading
            ' apart from single adds.
            _IsPopulating = True

            Try
                For Each i In e
                    Add(i)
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
        ''' Truncates the supplied request to only contain bars within range.
        ''' </summary>
        ''' <param name="p"></param>
        ''' <remarks>Required so the collector knows it already contained required bars to truncate to.</remarks>
        Public Overloads Sub AddRange(p As TimeSalesItemChain, starting As DateTime, ending As DateTime)
            If p.Data.Count = 0 Then
                Exit Sub
            End If

            ' Treats the first and last items as the earliest and latest, so the source is
            ' expected to be in time order.
            Dim FirstDate As DateTime = p.Data.First.Date
            Dim LastDate As DateTime = p.Data.Last.Date

            ' Fast path: if the source's span lies inside the window, for example 09:30 to 16:00
            ' within 09:00 to 17:00, every item is copied without filtering.
            If FirstDate >= starting AndAlso LastDate <= ending Then
                Me.AddRange(p.Data)
                Exit Sub
            End If

            ' Otherwise, each item is filtered against the inclusive window and Nothing entries
            ' are dropped. Snapshotting with ToList first keeps the query stable while the source
            ' is read.
            Me.AddRange((From b In p.Data.ToList Where b IsNot Nothing AndAlso b.Date >= starting AndAlso b.Date <= ending).ToList)
        End Sub

        Public Sub Update(e As TimeSalesItemChain)
            ' Takes on the source's owner key before the data is replaced. The resulting events
            ' are, in order: BeforeClear, AfterClear, BeforeAddRange, AddRangeComplete, then
            ' UpdateComplete.
            Me.Subscribe(e.DataOwnerKey)
            Me.Clear()
            Me.AddRange(e.Data)
            RaiseEvent UpdateComplete()
        End Sub

        Public Overrides Sub Load(e As System.Xml.Linq.XElement)
            ' The base object is loaded first. Then every child element of e is parsed as a
            ' TimeSalesItem, so the element is expected to have the layout Save writes.
            MyBase.Load(e)
            ' Clear raises its events here, but the item loop below does not raise the AddRange
            ' events.
            Me.Clear()

            _IsPopulating = True

            Try
                For Each i In e.Elements
                    Me.Add(New TimeSalesItem(i))
                Next
            Catch

            End Try

            _IsPopulating = False
        End Sub

        Public Function SaveWithoutData() As XElement
            ' Writes only the base object's element, with no item children. It is smaller than
            ' Save for state that does not need the candles.
            Return MyBase.Save()
        End Function

        Public Overrides Function Save() As XElement
            ' Item elements are appended after whatever the base Save writes, matching the order
            ' Load reads them in.
            Dim E As XElement = MyBase.Save()

            For Each i In Data
                ' A failing item, such as a Nothing one, is left out; the items after it are
                ' still written.
                Try
                    E.Add(i.Save)
                Catch

                End Try
            Next

            Return E
        End Function

        Private _IsPopulating As Boolean
        Public ReadOnly Property IsPopulating As Boolean
            Get
                Return _IsPopulating
            End Get
        End Property

        Public Sub Append(q As Quote)

        End Sub

        ''' <summary>
        ''' Removes all items after the date provided
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub TruncateAfter(e As Date)
            If Me.Data.Count = 0 Then
                Exit Sub
            End If

            'just loop through it all as it probably won't matter the performance
            Dim Matches As List(Of TimeSalesItem) = (From o As TimeSalesItem In Me.Data Where o IsNot Nothing AndAlso o.Date > e).ToList

            Matches.ForEach(Sub(c) Me.Data.Remove(c))
        End Sub

        ''' <summary>
        ''' Removes all items before the date provided
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub TruncateBefore(e As Date)
            If Me.Data.Count = 0 Then
                Exit Sub
            End If

            'just loop through it all as it probably won't matter the performance
            Dim Matches As List(Of TimeSalesItem) = (From o As TimeSalesItem In Me.Data Where o IsNot Nothing AndAlso o.Date < e).ToList

            Matches.ForEach(Sub(c) Me.Data.Remove(c))
        End Sub

        Private Sub ChangeIDInterval(v As HistQuoteDataBaseRequest.EnumBarInterval)
            If ID = Nothing Then
                Exit Sub
            End If

            Dim parts() As String = ID.Split("_")
            ID = HistQuoteDataBaseRequest.GetID(parts(0), v, New DateTime(CLng(parts(2))), New DateTime(CLng(parts(3))))
        End Sub

        ''' <summary>
        ''' Determines if the intra day full trade day is present of candles.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsFullTradingDay() As Boolean
            ' Fewer than two items cannot span a session.
            If Me.Data.Count < 2 Then
                Return False
            End If

            Dim Open As TimeSpan = Me.Data.First.Date.TimeOfDay
            Dim Close As TimeSpan = Me.Data.Last.Date.TimeOfDay

            ' Compares only the hour of the first and last items, relying on time order. For
            ' example, first 09:30 (hour 9) and last 16:00 (hour 16) return true, while a first
            ' item at 10:00 returns false.
            Return Open.Hours <= 9 AndAlso Close.Hours >= 16
        End Function

        ''' <summary>
        ''' Resiliant of null and no data
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CanUseChart() As Boolean
            ' True only when the chain has not been flagged invalid and holds at least one item.
            Return Not DataReturnedInvalid AndAlso IsDataReady
        End Function

        ''' <summary>
        ''' Truncates the supplied number of items from data
        ''' </summary>
        ''' <param name="AmountToTruncate"></param>
        ''' <remarks></remarks>
        Public Sub Truncate(AmountToTruncate As Integer)
            If AmountToTruncate < 1 Then
                Exit Sub
            End If

            ' Removes from the end of Data one item at a time. For example, 10 items with 3 to
            ' truncate leave the first 7.
            If Me.Data.Count > AmountToTruncate Then
                For i = 0 To AmountToTruncate - 1
                    Me.Data.RemoveAt(Me.Data.Count - 1)
                Next
            Else
                ' Asking for as many items as exist, or more, clears everything, which also raises
                ' BeforeClear and AfterClear.
                Me.Clear()
            End If
        End Sub

        Public Function GetSystemStateReportItem() As SystemStateReportItem Implements IReportSystemStateItem.GetSystemStateReportItem
            ' Builds one report node with a child name/value node per field. Dates are formatted
            ' through SystemStateReportItem.FormatDate.
            Dim Base As New SystemStateReportItem("Historical Chain")
            Base.Add(New SystemStateReportItem("Symbol", Symbol))

            Base.Add(New SystemStateReportItem("ID", ID))
            Base.Add(New SystemStateReportItem("Data Owner Key", DataOwnerKey))

            Base.Add(New SystemStateReportItem("Interval", BarInterval.ToString))

            Base.Add(New SystemStateReportItem("Candles", CStr(Me.Data.Count)))
            Base.Add(New SystemStateReportItem("Appends Quote Data", CStr(AppendsQuoteData)))

            Base.Add(New SystemStateReportItem("Created", SystemStateReportItem.FormatDate(Created)))
            Base.Add(New SystemStateReportItem("Last Appended", SystemStateReportItem.FormatDate(LastAppended)))
            Base.Add(New SystemStateReportItem("Last Added", SystemStateReportItem.FormatDate(LastAdded)))
            Base.Add(New SystemStateReportItem("Healthy", CStr(IsHealthy)))

            Return Base
        End Function

        Public Function IsHealthy() As Boolean Implements IReportHealth.IsHealthy
            ' LastAdded starts one minute before Created, so the chain reports unhealthy until an
            ' item is added.
            Return LastAdded > Created
        End Function

        Public Sub Clear()
            ' Each step is guarded separately, so a throwing BeforeClear handler neither prevents
            ' the clear nor suppresses AfterClear.
            Try
                RaiseEvent BeforeClear()
            Catch

            End Try

            Try
                Data.Clear()
            Catch

            End Try

            Try
                RaiseEvent AfterClear()
            Catch

            End Try
        End Sub

        ''' <summary>
        ''' Provides for a way to bulk add TimeSalesItems to an existing chain.
        ''' </summary>
        ''' <param name="h"></param>
        ''' <remarks></remarks>
        Public Sub LoadFrom(h As TimeSalesItemChain)
            ' Appends to the existing items without clearing them and without raising the AddRange
            ' events. An item that throws stops the copy, but IsPopulating is still reset.
            _IsPopulating = True

            Try
                For Each i In h.Data
                    Me.Add(i)
                Next
            Catch

            End Try

            _IsPopulating = False
        End Sub
    End Class
End Namespace
