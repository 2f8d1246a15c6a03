' Stand-in for the garleDor trading platform's data application: quotes and one-minute bars from
' the data folder's SYMBOL.csv files; served charts are kept in its charts folder.
Imports garleDor.Abstracts
Imports garleDor.Addin
Imports garleDor.Arguments
Imports garleDor.Data
Imports garleDor.Data.Collections
Imports garleDor.Response

Public Class DataApplication
    Implements IAddInDataApplicationInterface

    Private ReadOnly Platform As Platform

    Public Sub New(p As Platform)
        Platform = p
    End Sub

    Private ReadOnly Property ChartsFolder As String
        Get
            Return Directory.CreateDirectory(Path.Combine(Platform.DataFolder, "charts")).FullName
        End Get
    End Property

    Public Function Quote(ByVal Symbol As String) As Quote Implements IAddInDataApplicationInterface.Quote
        Return Platform.GetQuote(Symbol)
    End Function

    ''' <summary>
    ''' That day's one-minute bars converted to the interval by the library's chain; the chart is
    ''' kept in the charts folder.
    ''' </summary>
    Public Function OHLC(ByVal Symbol As String, ByVal t As HistQuoteDataBaseRequest.EnumBarInterval, ByVal Day As DateTime) As HistoricalDataPointChain Implements IAddInDataApplicationInterface.OHLC
        Dim chain As New HistoricalDataPointChain With {.Symbol = Symbol.Trim.ToUpperInvariant, .BarInterval = HistQuoteDataBaseRequest.EnumBarInterval._1_Minute}
        chain.AddRange(Platform.ReadBars(Symbol).Where(Function(b) b.Date.Date = Day.Date))
        If t <> chain.BarInterval Then chain = chain.ConvertTo(t)
        File.WriteAllText(Path.Combine(ChartsFolder, String.Format("{0}_{1}_{2:yyyyMMdd}.xml", chain.Symbol, CInt(t), Day)), chain.Save.ToString)
        Return chain
    End Function

    Public Sub RemoveAllChartsFromDirectoryCache() Implements IAddInDataApplicationInterface.RemoveAllChartsFromDirectoryCache
        For Each f In Directory.GetFiles(ChartsFolder)
            File.Delete(f)
        Next
    End Sub

    ' What no job of the example calls is not part of this stand-in.

    Public Sub RecordDataActivity(ByVal e As DataActivity) Implements IAddInDataApplicationInterface.RecordDataActivity
        Throw New NotSupportedException()
    End Sub

    Public Function GotoModule(e As InputBase) As MarketConditionStatus Implements IAddInDataApplicationInterface.GotoModule
        Throw New NotSupportedException()
    End Function

    Public Function GotoModuleByName(Reference As Order, ModuleName As String) As MarketConditionStatus Implements IAddInDataApplicationInterface.GotoModuleByName
        Throw New NotSupportedException()
    End Function

    Public Function GotoModuleAdvanced(ByVal e As ModuleArgument) As MarketConditionStatus Implements IAddInDataApplicationInterface.GotoModuleAdvanced
        Throw New NotSupportedException()
    End Function

    Public Function GetPropertyExtensionOutputValue(ByVal e As PropertyExtensionInput) As GenericResponse(Of Double) Implements IAddInDataApplicationInterface.GetPropertyExtensionOutputValue
        Throw New NotSupportedException()
    End Function

    Public Function GetPropertyExtensionOutputSignal(ByVal e As PropertyExtensionInput) As GenericResponse(Of SignalOutputItem.EnumSignalType) Implements IAddInDataApplicationInterface.GetPropertyExtensionOutputSignal
        Throw New NotSupportedException()
    End Function

    Public Function GetChildStrategyOutput(e As InputBase) As GenericResponse(Of OutputBase) Implements IAddInDataApplicationInterface.GetChildStrategyOutput
        Throw New NotSupportedException()
    End Function

    Public Function GetLastFullTradingDays(ByVal Symbol As String, ByVal t As HistQuoteDataBaseRequest.EnumBarInterval, NumberOfDays As Integer) As List(Of HistoricalDataPointChain) Implements IAddInDataApplicationInterface.GetLastFullTradingDays
        Throw New NotSupportedException()
    End Function

    Public Function GetLastFullTradingDays(ByVal Symbol As String, ByVal t As HistQuoteDataBaseRequest.EnumBarInterval, NumberOfDays As Integer, EndingFrom As Date) As List(Of HistoricalDataPointChain) Implements IAddInDataApplicationInterface.GetLastFullTradingDays
        Throw New NotSupportedException()
    End Function

    Public Function GetLastFullTradingDaysMerged(ByVal Symbol As String, ByVal t As HistQuoteDataBaseRequest.EnumBarInterval, NumberOfDays As Integer, EndingFrom As Date, AvoidWeekEnds As Boolean) As HistoricalDataPointChain Implements IAddInDataApplicationInterface.GetLastFullTradingDaysMerged
        Throw New NotSupportedException()
    End Function

    Public Function GetLastFullTradingDays(ByVal Symbol As String, ByVal t As HistQuoteDataBaseRequest.EnumBarInterval, NumberOfDays As Integer, EndingFrom As Date, AvoidWeekEnds As Boolean) As List(Of HistoricalDataPointChain) Implements IAddInDataApplicationInterface.GetLastFullTradingDays
        Throw New NotSupportedException()
    End Function

    Public Function GetOHLCSummary(ByVal Symbol As String, e As Date) As HistoricalDataPoint Implements IAddInDataApplicationInterface.GetOHLCSummary
        Throw New NotSupportedException()
    End Function

    Public Function OHLCIntradayPrime(ByVal e As HistoricalDataPointChain) As BasicResponse Implements IAddInDataApplicationInterface.OHLCIntradayPrime
        Throw New NotSupportedException()
    End Function

    Public Function OHLC(ByVal e As InputIndicatorBase) As HistoricalDataPointChain Implements IAddInDataApplicationInterface.OHLC
        Throw New NotSupportedException()
    End Function

    Public Function OHLC(ByVal e As TriggerInput) As HistoricalDataPointChain Implements IAddInDataApplicationInterface.OHLC
        Throw New NotSupportedException()
    End Function

    Public Function OHLC(ByVal Symbol As String, ByVal t As HistQuoteDataBaseRequest.EnumBarInterval, ByVal s As HistQuoteDataBaseRequest.EnumBarTimeSpan) As HistoricalDataPointChain Implements IAddInDataApplicationInterface.OHLC
        Throw New NotSupportedException()
    End Function

    Public Function GetAllChartData() As List(Of HistoricalDataPointChain) Implements IAddInDataApplicationInterface.GetAllChartData
        Throw New NotSupportedException()
    End Function

    Public Function GetAllQuotesData() As List(Of Quote) Implements IAddInDataApplicationInterface.GetAllQuotesData
        Throw New NotSupportedException()
    End Function

    Public Function GetATRPreviousTradingDay(ByVal e As AverageTrueRangeRequest) As AverageTrueRange Implements IAddInDataApplicationInterface.GetATRPreviousTradingDay
        Throw New NotSupportedException()
    End Function

    Public Function QuoteByOwner(ByVal Symbol As String, ByVal OwnerKey As String) As Quote Implements IAddInDataApplicationInterface.QuoteByOwner
        Throw New NotSupportedException()
    End Function

    Public Sub FlushQuote(ByVal Symbol As String) Implements IAddInDataApplicationInterface.FlushQuote
        Throw New NotSupportedException()
    End Sub

    Public Sub FlushAllQuotes() Implements IAddInDataApplicationInterface.FlushAllQuotes
        Throw New NotSupportedException()
    End Sub

    Public Sub FlushChartsBySymbol(ByVal Symbol As String) Implements IAddInDataApplicationInterface.FlushChartsBySymbol
        Throw New NotSupportedException()
    End Sub

    Public Sub FlushAllCharts() Implements IAddInDataApplicationInterface.FlushAllCharts
        Throw New NotSupportedException()
    End Sub

    Public Function QuoteDJI() As Quote Implements IAddInDataApplicationInterface.QuoteDJI
        Throw New NotSupportedException()
    End Function

    Public Function QuoteNasdaq() As Quote Implements IAddInDataApplicationInterface.QuoteNasdaq
        Throw New NotSupportedException()
    End Function

    Public Function QuoteSP500() As Quote Implements IAddInDataApplicationInterface.QuoteSP500
        Throw New NotSupportedException()
    End Function

    Public Function ContinuousAnalysisStart(ByVal e As ContinuousAnalysisRequest) As GenericResponse(Of Boolean) Implements IAddInDataApplicationInterface.ContinuousAnalysisStart
        Throw New NotSupportedException()
    End Function

    Public Function ContinuousAnalysisExist(ByVal e As ContinuousAnalysisKey) As Boolean Implements IAddInDataApplicationInterface.ContinuousAnalysisExist
        Throw New NotSupportedException()
    End Function

    Public Function ContinuousAnalysisState(ByVal e As ContinuousAnalysisKey) As GenericResponse(Of ContinuousAnalysisState) Implements IAddInDataApplicationInterface.ContinuousAnalysisState
        Throw New NotSupportedException()
    End Function

    Public Function ContinuousAnalysisRemove(ByVal e As ContinuousAnalysisKey) As GenericResponse(Of Boolean) Implements IAddInDataApplicationInterface.ContinuousAnalysisRemove
        Throw New NotSupportedException()
    End Function

    Public Function ContinuousAnalysisRemoveAll() As GenericResponse(Of Boolean) Implements IAddInDataApplicationInterface.ContinuousAnalysisRemoveAll
        Throw New NotSupportedException()
    End Function

    Public Function GetLevel1StreamingSnapShot(e As Level1StreamingSnapShotRequest) As LimitedConcurrentQueue(Of Level1Quote) Implements IAddInDataApplicationInterface.GetLevel1StreamingSnapShot
        Throw New NotSupportedException()
    End Function

    Public Function GetLevel2StreamingSnapShot(e As Level2StreamingSnapShotRequest) As LimitedConcurrentQueue(Of LimitOrderBook) Implements IAddInDataApplicationInterface.GetLevel2StreamingSnapShot
        Throw New NotSupportedException()
    End Function

End Class
