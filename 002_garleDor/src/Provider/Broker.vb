' Abstract base for brokerage providers, describing which features a broker supports, its
' commission structure per asset class and the order price types offered for each entry mode.
' Subclasses fill the protected Fees dictionary and must supply an icon banner. The default
' indexer falls back to an empty commission structure, while the per-class fee properties read the
' dictionary directly. Disposal follows the standard pattern guarded by a one-time flag.
' Subclasses can override StartUp, GetPreTradeDisclosureInfo, GetListOfOrderPriceTypes and
' GetFilteredEnumTypeNames, and support for top lists is detected by interface.
Imports garleDor.Data
Imports SysaRen
Imports garleDor.Abstracts.OrderBase

Namespace Provider
    <Serializable()> _
    <System.Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <Runtime.InteropServices.ComVisible(True)> _
    Public MustInherit Class Broker
        Inherits DataProvider
        Implements IDisposable

        Protected Sub New()

        End Sub

        Public Property DoesNotSupportEquityWeeklyOptions As Boolean
        Public Property SupportsEquityOptions As Boolean
        Public Property SupportsOrderRouting As Boolean

        Public Property SupportsOptionsAdvancedOrders As Boolean
        Public Property SupportsOptionSelectionViaCalendarToo As Boolean
        Public Property SupportsDowSPNasdaqQuoteRequest As Boolean = True
        Public Property Supports_FIXML As Boolean
        Public Property SupportsAONOrders As Boolean


        Public Property QuoteDJI As String
        Public Property QuoteNASD As String
        Public Property QuoteSPX As String


        Public Enum EnumCommssionBasedAssetClass
            Equity
            Options
            Forex
            Futures
        End Enum


        Private _Fee As Dictionary(Of EnumCommssionBasedAssetClass, BrokerCommissionStructure)
        ''' <summary>
        ''' Created on first access, so Fees is never Nothing when read, even before any subclass
        ''' adds an entry.
        ''' </summary>
        Protected ReadOnly Property Fees As Dictionary(Of EnumCommssionBasedAssetClass, BrokerCommissionStructure)
            Get
                If _Fee Is Nothing Then
                    _Fee = New Dictionary(Of EnumCommssionBasedAssetClass, BrokerCommissionStructure)
                End If
                Return _Fee
            End Get
        End Property

        Default Public ReadOnly Property Fee(e As EnumCommssionBasedAssetClass) As BrokerCommissionStructure
            Get
                ' For an unset asset class this returns a new default structure that is not stored
                ' in Fees, so changes made to it are not kept.
                If Fees.ContainsKey(e) Then Return Fees(e)
                Return New BrokerCommissionStructure
            End Get
        End Property


        ''' <summary>
        ''' Unlike the indexer, these read Fees directly and throw KeyNotFoundException when the
        ''' subclass has not registered that asset class.
        ''' </summary>
        Public ReadOnly Property FeesForEquites As BrokerCommissionStructure
            Get
                Return Fees(EnumCommssionBasedAssetClass.Equity)
            End Get
        End Property

        Public ReadOnly Property FeesForOptions As BrokerCommissionStructure
            Get
                Return Fees(EnumCommssionBasedAssetClass.Options)
            End Get
        End Property

        Public ReadOnly Property FeesForForex As BrokerCommissionStructure
            Get
                Return Fees(EnumCommssionBasedAssetClass.Forex)
            End Get
        End Property


        ''' <summary>
        ''' Defaults of 10000 shares and 1000 option lots; both are settable per broker.
        ''' </summary>
        Public Property Stock_Shares_Reallocation_Limit() As Integer = 10000
        Public Property Option_Lot_Reallocation_Limit() As Integer = 1000


        Public Sub ReqestQuote(q As Abstracts.Quote)

        End Sub
        ''' <summary>
        ''' Returns Nothing unless a subclass overrides it.
        ''' </summary>
        Public Overridable Function GetPreTradeDisclosureInfo() As PreTradeDisclosureInfo
            Return Nothing
        End Function

        Public MustOverride ReadOnly Property IconBanner As System.Windows.Media.ImageSource

        Public Overridable Sub StartUp()
            Return
        End Sub
        ''' <summary>
        ''' Builds a new list on every call, so callers may change it freely. Robot mode offers
        ''' limit, stop and stop-limit types tied to quotes or executed prices, plus market.
        ''' Advanced options mode offers market and net credit, debit and even. Any other mode gets
        ''' the five basic types.
        ''' </summary>
        Public Overridable Function GetListOfOrderPriceTypes(e As ProviderBase.EnumPriceTypesMode) As List(Of EnumPriceType)
            Dim Prices As New List(Of EnumPriceType)
            Select Case e
                Case ProviderBase.EnumPriceTypesMode.Robot_Trades
                    Prices.Add(EnumPriceType.LIMIT_AT_ASK)
                    Prices.Add(EnumPriceType.LIMIT_AT_BID)
                    Prices.Add(EnumPriceType.LIMIT_AT_PRICE)
                    Prices.Add(EnumPriceType.LIMIT_AT_MID)
                    Prices.Add(EnumPriceType.LIMIT_AT_OPEN)
                    Prices.Add(EnumPriceType.LIMIT_AT_PREVIOUS_CLOSE)
                    Prices.Add(EnumPriceType.LIMIT_AT_EXECUTED_ORDER_PRICE)

                    Prices.Add(EnumPriceType.STOP_AT_ASK)
                    Prices.Add(EnumPriceType.STOP_AT_BID)
                    Prices.Add(EnumPriceType.STOP_AT_MID)
                    Prices.Add(EnumPriceType.STOP_AT_PRICE)

                    Prices.Add(EnumPriceType.STOP_LIMIT_AT_ASK)
                    Prices.Add(EnumPriceType.STOP_LIMIT_AT_BID)
                    Prices.Add(EnumPriceType.STOP_LIMIT_OFFSET)

                    Prices.Add(EnumPriceType.STOP_AT_EXECUTED_ORDER_PRICE)
                    Prices.Add(EnumPriceType.Stop_at_Executed_Order_Price_Triggered_By_ASK)
                    Prices.Add(EnumPriceType.Stop_at_Executed_Order_Price_Triggered_By_MID)
                    Prices.Add(EnumPriceType.Stop_at_Executed_Order_Price_Triggered_By_BID)

                    Prices.Add(EnumPriceType.STOP_SEND_DIRECT_TO_BROKER)
                    Prices.Add(EnumPriceType.MARKET)

                Case ProviderBase.EnumPriceTypesMode.Advanced_Options
                    Prices.Add(EnumPriceType.MARKET)
                    Prices.Add(EnumPriceType.NET_CREDIT)
                    Prices.Add(EnumPriceType.NET_DEBIT)
                    Prices.Add(EnumPriceType.NET_EVEN)
                Case Else
                    Prices.Add(EnumPriceType.MARKET)
                    Prices.Add(EnumPriceType.LIMIT)
                    Prices.Add(EnumPriceType.STOP)
                    Prices.Add(EnumPriceType.STOP_LIMIT)
                    Prices.Add(EnumPriceType.MARKET_ON_CLOSE)
            End Select
            Return Prices
        End Function
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' After the first call disposedValue is True, so later calls skip this block.
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        Private disposedValue As Boolean ' To detect redundant calls

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            ' Finalization is skipped because cleanup has already run through Dispose(True).
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        Function SupportsEquityTopLists() As Boolean
            ' Support for equity top lists is shown by implementing
            ' ISupportEquityTopListEnumerations rather than by a flag property.
            Return TypeOf Me Is ISupportEquityTopListEnumerations
        End Function


        ''' <summary>
        ''' Only the bar interval enumeration is filtered here; other types do not get its names
        ''' from this base version.
        ''' </summary>
        Public Overridable Function GetFilteredEnumTypeNames(e As Type) As String()
            If e Is GetType(HistQuoteDataBaseRequest.EnumBarInterval) Then
                ' Keeps the names of intervals that IntervalToMinutes maps to at least one minute,
                ' in the enumeration's value order; any interval under one minute is dropped.
                Return [Enum].GetValues(GetType(HistQuoteDataBaseRequest.EnumBarInterval)).Cast(Of HistQuoteDataBaseRequest.EnumBarInterval).Where(Function(x) HistoricalDataPointChain.IntervalToMinutes(x) >= 1).Select(Function(x) [Enum].GetName(GetType(HistQuoteDataBaseRequest.EnumBarInterval), x)).ToArray

            End If

            Return "".Split
        End Function

    End Class
End Namespace
