' Declares the data side of the add-in service: module navigation that returns a
' MarketConditionStatus, property-extension and child-strategy outputs wrapped in GenericResponse,
' historical bars and OHLC chains by symbol, bar interval and day, quotes with cache flushes,
' continuous-analysis jobs addressed by a ContinuousAnalysisKey, and snapshots of level 1 and
' level 2 streaming queues. It is a WCF service contract and is also visible to COM. Only members
' marked OperationContract become WCF operations, but implementing classes must still provide
' every member.
Imports System.ServiceModel
Imports garleDor.Abstracts
Imports garleDor.Arguments
Imports garleDor.Data
Imports garleDor.Data.Collections

Namespace Addin
<ServiceContract()>
<System.Runtime.InteropServices.ComVisible(True)>
Public Interface IAddInDataApplicationInterface

    ''' <summary>
    ''' RecordDataActivity through GetChildStrategyOutput carry no OperationContract, so a WCF
    ''' client proxy does not see them; they are reachable only by calling an implementation
    ''' directly or through COM.
    ''' </summary>
    Sub RecordDataActivity(ByVal e As DataActivity)

    Function GotoModule(e As InputBase) As MarketConditionStatus
    Function GotoModuleByName(Reference As Order, ModuleName As String) As MarketConditionStatus

    Function GotoModuleAdvanced(ByVal e As ModuleArgument) As MarketConditionStatus

    Function GetPropertyExtensionOutputValue(ByVal e As PropertyExtensionInput) As Response.GenericResponse(Of Double)

    Function GetPropertyExtensionOutputSignal(ByVal e As PropertyExtensionInput) As Response.GenericResponse(Of SignalOutputItem.EnumSignalType)
    Function GetChildStrategyOutput(e As InputBase) As Response.GenericResponse(Of OutputBase)

    ''' <summary>
    ''' Three overloads: the later two add EndingFrom, and the last also AvoidWeekEnds. WCF needs a
    ''' unique operation name for each, as for OHLC below.
    ''' </summary>
    <OperationContract()>
    Function GetLastFullTradingDays(ByVal Symbol As String, ByVal t As HistQuoteDataBaseRequest.EnumBarInterval, NumberOfDays As Integer) As List(Of HistoricalDataPointChain)

    <OperationContract(Name:="GetLastFullTradingDaysEndingFrom")>
    Function GetLastFullTradingDays(ByVal Symbol As String, ByVal t As HistQuoteDataBaseRequest.EnumBarInterval, NumberOfDays As Integer, EndingFrom As Date) As List(Of HistoricalDataPointChain)

    ''' <summary>
    ''' Has its own operation name, so it needs no Name; it takes the same arguments as the
    ''' AvoidWeekEnds overload but returns a single HistoricalDataPointChain instead of a list.
    ''' </summary>
    <OperationContract()>
    Function GetLastFullTradingDaysMerged(ByVal Symbol As String, ByVal t As HistQuoteDataBaseRequest.EnumBarInterval, NumberOfDays As Integer, EndingFrom As Date, AvoidWeekEnds As Boolean) As HistoricalDataPointChain

    <OperationContract(Name:="GetLastFullTradingDaysAvoidWeekEnds")>
    Function GetLastFullTradingDays(ByVal Symbol As String, ByVal t As HistQuoteDataBaseRequest.EnumBarInterval, NumberOfDays As Integer, EndingFrom As Date, AvoidWeekEnds As Boolean) As List(Of HistoricalDataPointChain)

    <OperationContract()>
    Function GetOHLCSummary(ByVal Symbol As String, e As Date) As HistoricalDataPoint

    <OperationContract()>
    Function OHLCIntradayPrime(ByVal e As HistoricalDataPointChain) As Response.BasicResponse

    ''' <summary>
    ''' The four OHLC overloads map to the operation names OHLCByInput, OHLCByTriggerInput, OHLC and
    ''' OHLCByTimeSpan; only one overload may keep the default name, so a fifth overload needs its
    ''' own Name.
    ''' </summary>
    <OperationContract(Name:="OHLCByInput")>
    Function OHLC(ByVal e As InputIndicatorBase) As HistoricalDataPointChain

    <OperationContract(Name:="OHLCByTriggerInput")>
    Function OHLC(ByVal e As TriggerInput) As HistoricalDataPointChain

    <OperationContract()>
    Function OHLC(ByVal Symbol As String, ByVal t As HistQuoteDataBaseRequest.EnumBarInterval, ByVal Day As DateTime) As HistoricalDataPointChain

    <OperationContract(Name:="OHLCByTimeSpan")>
    Function OHLC(ByVal Symbol As String, ByVal t As HistQuoteDataBaseRequest.EnumBarInterval, ByVal s As HistQuoteDataBaseRequest.EnumBarTimeSpan) As HistoricalDataPointChain

    <OperationContract()>
    Function GetAllChartData() As List(Of HistoricalDataPointChain)

    <OperationContract()>
    Function GetAllQuotesData() As List(Of Quote)

    <OperationContract()>
    Function GetATRPreviousTradingDay(ByVal e As AverageTrueRangeRequest) As AverageTrueRange

    <OperationContract()>
    Function Quote(ByVal Symbol As String) As Quote

    <OperationContract()>
    Function QuoteByOwner(ByVal Symbol As String, ByVal OwnerKey As String) As Quote

    ''' <summary>
    ''' FlushQuote and FlushChartsBySymbol act on one symbol, while FlushAllQuotes and
    ''' FlushAllCharts take no symbol.
    ''' </summary>
    <OperationContract()>
    Sub FlushQuote(ByVal Symbol As String)

    <OperationContract()>
    Sub FlushAllQuotes()

    <OperationContract()>
    Sub FlushChartsBySymbol(ByVal Symbol As String)

    <OperationContract()>
    Sub FlushAllCharts()

    <OperationContract()>
    Function QuoteDJI() As Quote

    <OperationContract()>
    Function QuoteNasdaq() As Quote

    <OperationContract()>
    Function QuoteSP500() As Quote

    <OperationContract()>
    Sub RemoveAllChartsFromDirectoryCache()

    ''' <summary>
    ''' ContinuousAnalysisStart takes the full request, while Exist, State and Remove address a job
    ''' by ContinuousAnalysisKey; RemoveAll needs neither.
    ''' </summary>
    <OperationContract()>
    Function ContinuousAnalysisStart(ByVal e As ContinuousAnalysisRequest) As garleDor.Response.GenericResponse(Of Boolean)

    <OperationContract()>
    Function ContinuousAnalysisExist(ByVal e As ContinuousAnalysisKey) As Boolean

    <OperationContract()>
    Function ContinuousAnalysisState(ByVal e As ContinuousAnalysisKey) As Response.GenericResponse(Of ContinuousAnalysisState)

    <OperationContract()>
    Function ContinuousAnalysisRemove(ByVal e As ContinuousAnalysisKey) As Response.GenericResponse(Of Boolean)

    <OperationContract()>
    Function ContinuousAnalysisRemoveAll() As Response.GenericResponse(Of Boolean)

#Region "LIVE STREAMING"

    ''' <summary>
    ''' Snapshots come back as LimitedConcurrentQueue collections of Level1Quote or LimitOrderBook
    ''' items, shaped by the matching request type.
    ''' </summary>
    <OperationContract()>
    Function GetLevel1StreamingSnapShot(e As Level1StreamingSnapShotRequest) As LimitedConcurrentQueue(Of Level1Quote)

    <OperationContract()>
    Function GetLevel2StreamingSnapShot(e As Level2StreamingSnapShotRequest) As LimitedConcurrentQueue(Of LimitOrderBook)

#End Region

End Interface

End Namespace
