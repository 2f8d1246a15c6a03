' Exposes host data services to add-ins through a thin facade. Each call is forwarded unchanged to
' Master.Applications.Data, cast to the interface being implemented. Master is an untyped Object,
' so the path is resolved late-bound on every call. AddInBaseApplication holds that host and can
' receive it from a constructor or from ConnectService, and DisconnectService clears it.
' AddInOrderBasicApplication forwards order queries the same way, and AddInScriptApplication keeps
' a cancel flag with start and stop events.
Imports System.Runtime.InteropServices

Namespace Addin

<Serializable> _
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class AddInDataApplication
    Inherits AddInBaseApplication
    Implements IAddInDataApplicationInterface, Interfaces.IRequestOptionExpirationsDates, Interfaces.IRequestOptionChainStrikes, Interfaces.IRequestTicks, Linx.Services.LinxData

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal m As Object)
        MyBase.New(m)
    End Sub

    ''' <summary>
    ''' Data source routes; AddInConnectionBase.DataSourceRoute returns a value of this type taken
    ''' from the host's context.
    ''' </summary>
    Public Enum EnumDataSourceRoute
        Live
        BackTesting
        ForwardTesting
    End Enum


    ''' <summary>
    ''' A new GUID string is generated for each instance, so two instances never start with the same
    ''' value.
    ''' </summary>
    Public Property CurrentOwnerItemGUID As String = System.Guid.NewGuid.ToString

    ''' <summary>
    ''' Backed by a Shared field, so all instances share one dictionary, created by whichever
    ''' instance reads it first.
    ''' </summary>
    Public ReadOnly Property StaticData As Data.Collections.OwnershipbasedDictionary(Of Object)
        Get
            If _StaticData Is Nothing Then _StaticData = New Data.Collections.OwnershipbasedDictionary(Of Object)()
            Return _StaticData
        End Get
    End Property
    Private Shared _StaticData As Data.Collections.OwnershipbasedDictionary(Of Object)

#Region " Basic "
    ''' <summary>
    ''' Re-resolves Master.Applications.Data on every call rather than caching it, so a host given
    ''' through ConnectService is used on the next call; while Master is Nothing the late-bound
    ''' access throws.
    ''' </summary>
    Private Function DataInterface() As IAddInDataApplicationInterface
        Return CType(Master.Applications.Data, IAddInDataApplicationInterface)
    End Function
#Region " Quote "
    Public Function QuoteDJI() As Abstracts.Quote Implements IAddInDataApplicationInterface.QuoteDJI
        Return DataInterface.QuoteDJI()
    End Function

    Public Function QuoteNasdaq() As Abstracts.Quote Implements IAddInDataApplicationInterface.QuoteNasdaq
        Return DataInterface.QuoteNasdaq()
    End Function

    Public Function QuoteSP500() As Abstracts.Quote Implements IAddInDataApplicationInterface.QuoteSP500
        Return DataInterface.QuoteSP500()
    End Function

    ''' <summary>
    ''' The symbol is passed through as given; this class does no validation or caching of quotes.
    ''' </summary>
    Public Function Quote(ByVal Symbol As String) As Abstracts.Quote Implements IAddInDataApplicationInterface.Quote
        Return DataInterface.Quote(Symbol)
    End Function

#End Region

#Region " Flushing "
    ''' <summary>
    ''' The flushing calls only forward; any cache the host clears lives on the host side.
    ''' </summary>
    Public Sub RemoveAllChartsFromDirectoryCache() Implements IAddInDataApplicationInterface.RemoveAllChartsFromDirectoryCache
        DataInterface.RemoveAllChartsFromDirectoryCache()
    End Sub

    Public Sub FlushAllQuotes() Implements IAddInDataApplicationInterface.FlushAllQuotes
        DataInterface.FlushAllQuotes()
    End Sub

    Public Sub FlushQuote(ByVal Symbol As String) Implements IAddInDataApplicationInterface.FlushQuote
        DataInterface.FlushQuote(Symbol)
    End Sub

    Public Sub FlushAllCharts() Implements IAddInDataApplicationInterface.FlushAllCharts
        DataInterface.FlushAllCharts()
    End Sub

    Public Sub FlushChartsBySymbol(ByVal Symbol As String) Implements IAddInDataApplicationInterface.FlushChartsBySymbol
        DataInterface.FlushChartsBySymbol(Symbol)
    End Sub

    Public Function QuoteByOwner(ByVal Symbol As String, ByVal OwnerKey As String) As Abstracts.Quote Implements IAddInDataApplicationInterface.QuoteByOwner
        Return DataInterface.QuoteByOwner(Symbol, OwnerKey)
    End Function
#End Region

#Region " Historical Chart / OHLC "
    Public Function GetOHLCSummary(ByVal Symbol As String, ByVal e As Date) As Data.HistoricalDataPoint Implements IAddInDataApplicationInterface.GetOHLCSummary
        Return DataInterface.GetOHLCSummary(Symbol, e)
    End Function

    ''' <summary>
    ''' Four OHLC overloads, chosen by argument type, each forwarding to the host overload with the
    ''' same parameters.
    ''' </summary>
    Public Function OHLC(ByVal e As InputIndicatorBase) As Data.HistoricalDataPointChain Implements IAddInDataApplicationInterface.OHLC
        Return DataInterface.OHLC(e)
    End Function

    ''' <summary>
    ''' overloaded
    ''' </summary>
    ''' <remarks>here is the trigger overload</remarks>
    Public Function OHLC(ByVal e As TriggerInput) As Data.HistoricalDataPointChain Implements IAddInDataApplicationInterface.OHLC
        Return DataInterface.OHLC(e)
    End Function

    ''' <summary>
    ''' for a particular day.
    ''' </summary>
    Public Function OHLC(ByVal Symbol As String, ByVal t As Data.HistQuoteDataBaseRequest.EnumBarInterval, ByVal Day As Date) As Data.HistoricalDataPointChain Implements IAddInDataApplicationInterface.OHLC
        Return DataInterface.OHLC(Symbol, t, Day)
    End Function

    ''' <summary>
    ''' retrieves data for a timespan
    ''' </summary>
    Public Function OHLC(ByVal Symbol As String, ByVal t As Data.HistQuoteDataBaseRequest.EnumBarInterval, ByVal s As Data.HistQuoteDataBaseRequest.EnumBarTimeSpan) As Data.HistoricalDataPointChain Implements IAddInDataApplicationInterface.OHLC
        Return DataInterface.OHLC(Symbol, t, s)
    End Function
#End Region


#End Region

#Region " Interface Extensions "

    ''' <summary>
    ''' These three methods cast the host's data application to a narrower interface each time; if
    ''' it does not implement that interface, the cast throws InvalidCastException.
    ''' </summary>
    Public Function GetOptionChainStrikes(ByVal Symbol As String, ByVal ExpirationDate As Date) As List(Of Abstracts.OptionChain) Implements Interfaces.IRequestOptionChainStrikes.GetOptionChainStrikes
        Return CType(Me.Master.Applications.Data, Interfaces.IRequestOptionChainStrikes).GetOptionChainStrikes(Symbol, ExpirationDate)
    End Function

    Public Function GetOptionExpirationDates(ByVal Symbol As String) As List(Of Abstracts.OptionChainExpirationDate) Implements Interfaces.IRequestOptionExpirationsDates.GetOptionExpirationDates
        Return CType(Me.Master.Applications.Data, Interfaces.IRequestOptionExpirationsDates).GetOptionExpirationDates(Symbol)
    End Function

    Public Function GetTicks(ByVal e As Abstracts.TickRequest) As List(Of Abstracts.Tick) Implements Interfaces.IRequestTicks.GetTicks
        Return CType(Me.Master.Applications.Data, Interfaces.IRequestTicks).GetTicks(e)
    End Function
#End Region

#Region " Implementation "
    ''' <summary>
    ''' Private with Implements, so it can only be reached through IAddInDataApplicationInterface.
    ''' </summary>
    Private Function GetATRPreviousTradingDay(e As Abstracts.AverageTrueRangeRequest) As Abstracts.AverageTrueRange Implements IAddInDataApplicationInterface.GetATRPreviousTradingDay
        Return DataInterface.GetATRPreviousTradingDay(e)
    End Function

    Public Function OHLCIntradayPrime(ByVal e As Data.HistoricalDataPointChain) As Response.BasicResponse Implements IAddInDataApplicationInterface.OHLCIntradayPrime
        Return DataInterface.OHLCIntradayPrime(e)
    End Function

    Public Function GetAllChartData() As System.Collections.Generic.List(Of Data.HistoricalDataPointChain) Implements IAddInDataApplicationInterface.GetAllChartData
        Return DataInterface.GetAllChartData()
    End Function

    Public Function GetAllQuotesData() As System.Collections.Generic.List(Of Abstracts.Quote) Implements IAddInDataApplicationInterface.GetAllQuotesData
        Return DataInterface.GetAllQuotesData()
    End Function

    ''' <summary>
    ''' Supplies Now as the ending time; a call at 15:30 asks the host for NumberOfDays full trading
    ''' days ending at that moment.
    ''' </summary>
    Public Function GetLastFullTradingDays(ByVal Symbol As String, ByVal t As Data.HistQuoteDataBaseRequest.EnumBarInterval, ByVal NumberOfDays As Integer) As List(Of Data.HistoricalDataPointChain) Implements IAddInDataApplicationInterface.GetLastFullTradingDays
        Return DataInterface.GetLastFullTradingDays(Symbol, t, NumberOfDays, Now)
    End Function

    Public Function GetLastFullTradingDays(ByVal Symbol As String, ByVal t As Data.HistQuoteDataBaseRequest.EnumBarInterval, ByVal NumberOfDays As Integer, ByVal Ending As Date) As List(Of Data.HistoricalDataPointChain) Implements IAddInDataApplicationInterface.GetLastFullTradingDays
        Return DataInterface.GetLastFullTradingDays(Symbol, t, NumberOfDays, Ending)
    End Function

    ''' <summary>
    ''' Unlike GetLastFullTradingDays, this returns a single merged chain instead of a list with one
    ''' chain per day.
    ''' </summary>
    Public Function GetLastFullTradingDaysMerged(ByVal Symbol As String, ByVal t As Data.HistQuoteDataBaseRequest.EnumBarInterval, ByVal NumberOfDays As Integer, ByVal Ending As Date, ByVal AvoidWeekends As Boolean) As Data.HistoricalDataPointChain Implements IAddInDataApplicationInterface.GetLastFullTradingDaysMerged
        Return DataInterface.GetLastFullTradingDaysMerged(Symbol, t, NumberOfDays, Ending, AvoidWeekends)
    End Function


    ''' <summary>
    ''' Same as the four-argument overload but also passes AvoidWeekEnds through to the host.
    ''' </summary>
    Public Function GetLastFullTradingDays(ByVal Symbol As String, ByVal t As Data.HistQuoteDataBaseRequest.EnumBarInterval, ByVal NumberOfDays As Integer, ByVal EndingFrom As Date, ByVal AvoidWeekEnds As Boolean) As List(Of Data.HistoricalDataPointChain) Implements IAddInDataApplicationInterface.GetLastFullTradingDays
        Return DataInterface.GetLastFullTradingDays(Symbol, t, NumberOfDays, EndingFrom, AvoidWeekEnds)
    End Function

#Region " New Analysis Pattern "
    ''' <summary>
    ''' Continuous analyses are addressed by a ContinuousAnalysisKey; start, state and removal are
    ''' all done by the host, and this class keeps no record of them.
    ''' </summary>
    Public Function ContinuousAnalysisExist(e As Arguments.ContinuousAnalysisKey) As Boolean Implements IAddInDataApplicationInterface.ContinuousAnalysisExist
        Return DataInterface.ContinuousAnalysisExist(e)
    End Function
    Public Function ContinuousAnalysisStart(e As Arguments.ContinuousAnalysisRequest) As Response.GenericResponse(Of Boolean) Implements IAddInDataApplicationInterface.ContinuousAnalysisStart
        Return DataInterface.ContinuousAnalysisStart(e)
    End Function

    Public Function ContinuousAnalysisState(e As Arguments.ContinuousAnalysisKey) As Response.GenericResponse(Of Arguments.ContinuousAnalysisState) Implements IAddInDataApplicationInterface.ContinuousAnalysisState
        Return DataInterface.ContinuousAnalysisState(e)
    End Function
    Public Function ContinuousAnalysisRemove(e As Arguments.ContinuousAnalysisKey) As Response.GenericResponse(Of Boolean) Implements IAddInDataApplicationInterface.ContinuousAnalysisRemove
        Return DataInterface.ContinuousAnalysisRemove(e)
    End Function
    Public Function ContinuousAnalysisRemoveAll() As Response.GenericResponse(Of Boolean) Implements IAddInDataApplicationInterface.ContinuousAnalysisRemoveAll
        Return DataInterface.ContinuousAnalysisRemoveAll()
    End Function
    ''' <summary>
    ''' Returns the host's LimitedConcurrentQueue of Level 1 quotes directly.
    ''' </summary>
    Public Function GetLevel1StreamingSnapShot(e As Arguments.Level1StreamingSnapShotRequest) As Data.Collections.LimitedConcurrentQueue(Of Abstracts.Level1Quote) Implements IAddInDataApplicationInterface.GetLevel1StreamingSnapShot
        Return DataInterface.GetLevel1StreamingSnapShot(e)
    End Function

    Public Function GetLevel2StreamingSnapShot(e As Arguments.Level2StreamingSnapShotRequest) As Data.Collections.LimitedConcurrentQueue(Of Abstracts.LimitOrderBook) Implements IAddInDataApplicationInterface.GetLevel2StreamingSnapShot
        Return DataInterface.GetLevel2StreamingSnapShot(e)
    End Function

#End Region

#Region " Market Condition System "
    ''' <summary>
    ''' Market condition calls return the host's status or response objects unchanged.
    ''' </summary>
    Public Function GotoModule(e As InputBase) As Abstracts.MarketConditionStatus Implements IAddInDataApplicationInterface.GotoModule
        Return DataInterface.GotoModule(e)
    End Function

    Public Function GetPropertyExtensionOutputValue(e As PropertyExtensionInput) As Response.GenericResponse(Of Double) Implements IAddInDataApplicationInterface.GetPropertyExtensionOutputValue
        Return DataInterface.GetPropertyExtensionOutputValue(e)
    End Function

    Public Function GetChildStrategyOutput(e As InputBase) As Response.GenericResponse(Of OutputBase) Implements IAddInDataApplicationInterface.GetChildStrategyOutput
        Return DataInterface.GetChildStrategyOutput(e)
    End Function
    ''' <summary>
    ''' Resolves the module by name for the given order instead of by an InputBase.
    ''' </summary>
    Public Function GotoModuleByName(ByVal Reference As Abstracts.Order,
                                     ByVal ModuleName As String) As Abstracts.MarketConditionStatus Implements IAddInDataApplicationInterface.GotoModuleByName
        Return DataInterface.GotoModuleByName(Reference, ModuleName)
    End Function

    Public Function GetPropertyExtensionOutputSignal(e As PropertyExtensionInput) As Response.GenericResponse(Of SignalOutputItem.EnumSignalType) Implements IAddInDataApplicationInterface.GetPropertyExtensionOutputSignal
        Return DataInterface.GetPropertyExtensionOutputSignal(e)
    End Function

    ''' <summary>
    ''' Forwarded with no return value, so the caller gets no confirmation here.
    ''' </summary>
    Public Sub RecordDataActivity(e As Abstracts.DataActivity) Implements IAddInDataApplicationInterface.RecordDataActivity
        DataInterface.RecordDataActivity(e)
    End Sub
#End Region


    Public Function GotoModuleAdvanced(e As Arguments.ModuleArgument) As Abstracts.MarketConditionStatus Implements IAddInDataApplicationInterface.GotoModuleAdvanced
        Return DataInterface.GotoModuleAdvanced(e)
    End Function

#End Region


End Class

''' <summary>
''' Order facade that forwards to Master.Applications.Order through late binding, with no interface
''' cast.
''' </summary>
<Serializable()> _
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class AddInOrderBasicApplication
    Inherits AddInBaseApplication

    Public Sub New(ByVal m As Object)
        MyBase.New(m)
    End Sub
    Public Sub New()
        MyBase.New()
    End Sub

#Region " Interface Extensions "

    ''' <summary>
    ''' Flag is passed to the host unchanged.
    ''' </summary>
    Public Function GetOrders(ByVal Flag As String) As IEnumerable(Of Abstracts.OrderList)
        Return Me.Master.Applications.Order.GetOrders(Flag)
    End Function
    Public Function GetQueuedOrders(ByVal Flag As String) As IEnumerable(Of Abstracts.Order)
        Return Me.Master.Applications.Order.GetQueuedOrders(Flag)
    End Function
#End Region

End Class

''' <summary>
''' Holds the host object for every facade, settable by constructor or by ConnectService.
''' </summary>
<Serializable()> _
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class AddInBaseApplication
    Implements Linx.API.Interfaces.ILinxServiceProviderBase

    Public Sub New(ByVal m As Object)
        _Master = m
    End Sub
    Public Sub New()

    End Sub

    Private _Master As Object = Nothing
    Protected Friend ReadOnly Property Master As Object
        Get
            Return _Master
        End Get
    End Property

    ''' <summary>
    ''' Takes the host from the service configuration, replacing any host given to the constructor.
    ''' </summary>
    Public Overridable Sub ConnectService(e As Linx.API.Configuration.ServiceHostConfiguration) Implements Linx.API.Interfaces.ILinxServiceProviderBase.ConnectService
        _Master = e.Master
    End Sub

    ''' <summary>
    ''' After this, Master is Nothing, so forwarding calls in derived classes fail until
    ''' ConnectService runs again.
    ''' </summary>
    Public Overridable Sub DisconnectService() Implements Linx.API.Interfaces.ILinxServiceProviderBase.DisconnectService
        _Master = Nothing
    End Sub
End Class

''' <summary>
''' Holds the cancel flag that scripts poll through AddInConnection.CancelScript.
''' </summary>
<Serializable()> _
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public NotInheritable Class AddInScriptApplication
    Inherits AddInBaseApplication

    Public Sub New(ByVal m As Object)
        MyBase.New(m)
    End Sub

    Public Delegate Sub OnStopScriptEventHandler()
    Public Event OnStopScript As OnStopScriptEventHandler

    Public Delegate Sub OnStartScriptEventHandler()
    Public Event OnStartScript As OnStartScriptEventHandler

    ''' <summary>
    ''' Clears the flag before raising OnStartScript, so handlers already see CancelScript as False.
    ''' </summary>
    Public Sub StartScript()
        _CancelScript = False
        RaiseEvent OnStartScript()
    End Sub


    ''' <summary>
    ''' Sets the flag before raising OnStopScript, so handlers reading CancelScript during the event
    ''' see True.
    ''' </summary>
    Public Sub StopScript()
        _CancelScript = True
        RaiseEvent OnStopScript()
    End Sub

    Public ReadOnly Property CancelScript As Boolean
        Get
            Return _CancelScript
        End Get
    End Property
    Private _CancelScript As Boolean = False

End Class
End Namespace
