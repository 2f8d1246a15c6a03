' Models a position held in an account, built around a private Quote that backs the symbol,
' description, option contract fields and latest prices. RecaluteUsingCurrentQuote takes a fresh
' quote, copies its prices into the inner quote, and derives market value, total gain, unrealized
' gain and intraday change, then fills string copies of these for display. Most setters raise
' NotifyChange so bound views refresh, but several pass-through properties do not, and the
' recalculation raises those notifications itself. ConvertToQuote and ConvertToOrder turn the
' position back into a quote or an entering order, and Append merges another lot by weighted
' average price.
Imports System.ComponentModel.DataAnnotations

Imports System.ComponentModel
Imports System.Windows.Media
Imports garleDor.Tools



Namespace Abstracts


    <SerializableAttribute()> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
        <ComponentModel.Bindable(True)> _
    <System.Runtime.InteropServices.ComVisible(True)>
    Public NotInheritable Class AccountPosition
        Inherits AccountBase
        Implements Interfaces.IRecaluteUsingCurrentQuote
        Implements Interfaces.IConvertToQuote
        Implements Interfaces.IConvertToOrder

        ''' <summary>
        ''' Sets only the broker, so accountID keeps the placeholder default from AccountBase.
        ''' </summary>
        Public Sub New(ByVal iBrokerID As String)
            MyBase.New()
            BrokerID = iBrokerID
        End Sub
        Public Sub New(ByVal a As Account, ByVal Q As Quote)
            BrokerID = a.BrokerID
            accountID = a.accountID
            SetInnerQuote(Q)
        End Sub
        Public Sub New(ByVal iBrokerID As String, ByVal iaccountID As String, ByVal Q As Quote)
            MyBase.New()
            BrokerID = iBrokerID
            accountID = iaccountID
            SetInnerQuote(Q)
        End Sub
        Sub New()
        End Sub
        Sub New(ByVal a As Account)
            MyBase.New(a)
        End Sub
        ''' <summary>
        ''' Symbol, description, prices, type, strike and expiration all read and write this one
        ''' object, so replacing it changes every one of them at once.
        ''' </summary>
        Private _InnerQuote As New Quote
        <ComponentModel.Bindable(False)>
        Public ReadOnly Property InnerQuote As Quote
            Get
                Return _InnerQuote
            End Get
        End Property
        ''' <summary>
        ''' Replaces the backing quote with q.Copy() and raises no change notification, so bound
        ''' views do not refresh until later property changes arrive.
        ''' </summary>
        Sub SetInnerQuote(ByVal q As Quote)
            _InnerQuote = q.Copy()

        End Sub

        ''' <summary>
        ''' Passing any BaseAbstract that is not an AccountPosition throws InvalidCastException.
        ''' </summary>
        Public Overrides Function IsTheSame(ByVal e As BaseAbstract) As Boolean
            Return IsTheSame(DirectCast(e, AccountPosition))
        End Function
        ''' <summary>
        ''' Two positions are the same when broker, account, long/short side and inner quote all
        ''' match. Quantity, prices and gains are not compared.
        ''' </summary>
        Overloads Function IsTheSame(ByVal e As AccountPosition) As Boolean

            Return CommonShared.StringEquals(BrokerID, e.BrokerID) AndAlso CommonShared.StringEquals(accountID, e.accountID) AndAlso e.longOrShort = longOrShort AndAlso InnerQuote.IsTheSame(e.InnerQuote)
        End Function
        Function IsSameBroker(ByVal iBrokerID As String) As Boolean
            Return CommonShared.StringEquals(BrokerID, iBrokerID)
        End Function

        ''' <summary>
        ''' Seeds the order from this position's Save output, then loads a minimal quote rebuilt
        ''' from the contract fields. The quote must be loaded before GetEnteringOrderAction runs,
        ''' because that call reads t.Quote together with the side.
        ''' </summary>
        Function ConvertToOrder() As Order Implements Interfaces.IConvertToOrder.ConvertToOrder
            Dim t As New Order(Save)
            With t
                .Quote.Load(ConvertToQuote.SaveMinimum)
                .orderedQuantity = qty
                .orderAction = Order.GetEnteringOrderAction(t.Quote, longOrShort)
                .orderId = t.Generate20CharID
            End With
            Return t
        End Function

#Region "Recalculate on Quote"

    ''' <summary>
    ''' Recomputed on every read from GainN: green above zero, light gray at zero, red below, each
    ''' faded by 50 through GetFadedColor. The setter ignores its value and only raises
    ''' notification, so any assignment makes bindings read the colour again.
    ''' </summary>
    <Bindable(True), Display(AutoGenerateField:=False)>
    Public Property MarketValueColor As SolidColorBrush
        Get
            Dim c As Color = If(GainN > 0, Colors.Green, If(GainN = 0, Colors.LightGray, Colors.Red))

            Return New SolidColorBrush(Tools.ToolSet.GetFadedColor(c, 50))
        End Get
        Set(value As SolidColorBrush)
            NotifyChange("MarketValueColor")
        End Set
    End Property
        ''' <summary>
        ''' The string gain fields are filled by RecaluteUsingCurrentQuote with currency or percent
        ''' formatting. The numeric N properties hold the values those strings are made from.
        ''' </summary>
        Private _Gain As String
        <Display(Name:="Gain $", Description:="Total gain for position.")> _
        Property Gain As String
            Get
                Return _Gain
            End Get
            Set(value As String)
                If _Gain <> value Then
                    _Gain = value
                    NotifyChange("Gain")
                End If
            End Set
        End Property
        Private _GainPCT As String
        <Display(Name:="Gain %", Description:="Total gain percent for position.")> _
        Property GainPCT As String
            Get
                Return _GainPCT
            End Get
            Set(value As String)
                If _GainPCT <> value Then
                    _GainPCT = value
                    NotifyChange("GainPCT")
                End If
            End Set
        End Property
        Private _GainIntraday As String
        <Display(Name:="Change $", Description:="Total change for position.")> _
        Property GainIntraday As String
            Get
                Return _GainIntraday
            End Get
            Set(value As String)
                If _GainIntraday <> value Then
                    _GainIntraday = value
                    NotifyChange("GainIntraday")
                End If
            End Set
        End Property
        Private _GainIntradayPCT As String
        <Display(Name:="Change %", Description:="Total change percent for position.")> _
        Property GainIntradayPCT As String
            Get
                Return _GainIntradayPCT
            End Get
            Set(value As String)
                If _GainIntradayPCT <> value Then
                    _GainIntradayPCT = value
                    NotifyChange("GainIntradayPCT")
                End If
            End Set
        End Property
        Private _UnrealizedGain As Decimal
        <Display(Name:="Unrealized Gain", Description:="Unrealized gain for position.")> _
         <DisplayFormat(DataFormatString:="{0:0.00###}")> _
        Property UnrealizedGain As Decimal
            Get
                Return _UnrealizedGain
            End Get
            Set(value As Decimal)
                If _UnrealizedGain <> value Then
                    _UnrealizedGain = value
                    NotifyChange("UnrealizedGain")
                End If
            End Set
        End Property

        Private _Unrealized_PCT_Gain As Decimal
        <Display(Name:="Unrealized % Gain", Description:="Unrealized percentage gain for position.")> _
         <DisplayFormat(DataFormatString:="{0:0.00###}")> _
        Property Unrealized_PCT_Gain As Decimal
            Get
                Return _Unrealized_PCT_Gain
            End Get
            Set(value As Decimal)
                If _Unrealized_PCT_Gain <> value Then
                    _Unrealized_PCT_Gain = value
                    NotifyChange("Unrealized_PCT_Gain")
                End If
            End Set
        End Property
        Private _GainN As Decimal
        <Display(Name:="Gain", Description:="Total gain for position.(numeric)")> _
         <DisplayFormat(DataFormatString:="{0:0.00###}")> _
        Property GainN As Decimal
            Get
                Return _GainN
            End Get
            Set(value As Decimal)
                If _GainN <> value Then
                    _GainN = value
                    NotifyChange("GainN")


                    ' The setter discards this value. The assignment only fires the colour
                    ' notification, so the brush follows each change to GainN.
                    MarketValueColor = Nothing
                End If
            End Set
        End Property
        Private _GainPCTN As Decimal
        <Display(Name:="Gain PCT", Description:="Total gain percent for position.(numeric)")> _
        Property GainPCTN As Decimal
            Get
                Return _GainPCTN
            End Get
            Set(value As Decimal)
                If _GainPCTN <> value Then
                    _GainPCTN = value
                    NotifyChange("GainPCTN")
                End If
            End Set
        End Property
        Private _GainIntradayN As Decimal
        <Display(Name:="Change", Description:="Total change for position.(numeric)")> _
        Property GainIntradayN As Decimal
            Get
                Return _GainIntradayN
            End Get
            Set(value As Decimal)
                If _GainIntradayN <> value Then
                    _GainIntradayN = value
                    NotifyChange("GainIntradayN")
                End If
            End Set
        End Property
        Private _GainIntradayPCTN As Decimal
        <Display(Name:="Change PCT", Description:="Total change percent for position.(numeric)")> _
        Property GainIntradayPCTN As Decimal
            Get
                Return _GainIntradayPCTN
            End Get
            Set(value As Decimal)
                If _GainIntradayPCTN <> value Then
                    _GainIntradayPCTN = value
                    NotifyChange("GainIntradayPCTN")
                End If
            End Set
        End Property

#End Region
        ''' <summary>
        ''' A reversing order must carry a quote equal to the one rebuilt from this position, a
        ''' short flag that maps to the same side, and the same account ID.
        ''' </summary>
        Function CanInverseTransaction(ByVal o As OrderBase) As Boolean
            Return o.Quote.IsTheSame(ConvertToQuote) AndAlso
                GetLongShort(o.IsSoldShort) = longOrShort AndAlso
                    accountID = o.accountID
        End Function
        ''' <summary>
        ''' Rebuilds a quote from the position's own symbol, type, strike, expiration and call/put
        ''' fields, not from the inner quote's prices. Days to expiration come from the whole-day
        ''' part of the span from EST now to the expiry date, so an expiry three days and five hours
        ''' ahead gives 3.
        ''' </summary>
        Function ConvertToQuote() As Quote Implements Interfaces.IConvertToQuote.ConvertToQuote
            Dim Q As New Quote With {.symbol = Symbol, .type = typeCode, .strikePrice = strikePrice}
            ' When the expiration is unset or invalid, GetOptionExpirationDate returns
            ' DateTime.MinValue, and the day count comes out as a large negative number.
            Q.daysToExpiration = GetOptionExpirationDate().Subtract(MarketMath.TimeEST()).Days
            Q.expirationYear = expYear
            Q.expirationDay = expDay
            Q.expirationMonth = expMonth
            Q.OptionType = callPut
            Q.ConvertFromOptionSymbology()
            Q.ApplyFinalSettings()
            Return Q
        End Function
        ''' <summary>
        ''' expirationYear, expirationMonth and expirationDay wrap expYear, expMonth and expDay and
        ''' add change notification, which the wrapped properties do not raise.
        ''' </summary>
        <Display(AutoGenerateField:=False)>
        <ComponentModel.Bindable(False)>
        Public Property expirationYear As Integer
            Get
                Return expYear
            End Get
            Set(value As Integer)
                If expYear <> value Then
                    expYear = value
                    NotifyChange("expirationYear")
                End If
            End Set
        End Property
        <Display(AutoGenerateField:=False)>
        <ComponentModel.Bindable(False)>
        Public Property expirationMonth As Integer
            Get
                Return expMonth
            End Get
            Set(value As Integer)
                If expMonth <> value Then
                    expMonth = value
                    NotifyChange("expirationMonth")
                End If
            End Set
        End Property
        <Display(AutoGenerateField:=False)>
        <ComponentModel.Bindable(False)>
        Public Property expirationDay As Integer
            Get
                Return expDay
            End Get
            Set(value As Integer)
                If expDay <> value Then
                    expDay = value
                    NotifyChange("expirationDay")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Writes the three parts directly and raises no notification.
        ''' </summary>
        Sub SetOptionExpirationDate(ByVal e As System.DateTime)
            expMonth = e.Month
            expDay = e.Day
            expYear = e.Year
        End Sub
        ''' <summary>
        ''' Returns Nothing, which is DateTime.MinValue, when the month is zero. It also returns
        ''' Nothing when the year, month and day do not form a valid date, because the DateTime
        ''' constructor throws and the exception is caught.
        ''' </summary>
        Function GetOptionExpirationDate() As System.DateTime
            Try
                If expMonth = Nothing Then Return Nothing
                Return New System.DateTime(expYear, expMonth, expDay)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

#Region "Account Position Info"
        ''' <summary>
        ''' count and marker are plain storage with no change notification.
        ''' </summary>
        Private _count As Int64
        <Display(Name:="Count", Description:="Number of positions in the account.")> _
        Public Property count As Int64
            Get
                Return _count
            End Get
            Set(value As Int64)
                _count = value
            End Set
        End Property
        Private _marker As String
        <Display(Name:="Marker", Description:="Positions in the account if there are more than 25 position.")> _
        Public Property marker As String
            Get
                Return _marker
            End Get
            Set(value As String)
                _marker = value
            End Set
        End Property

        Private _costBasis As Decimal
        <Display(Name:="Cost Basis", Description:="The total cost paid for position.")> _
        <DisplayFormat(DataFormatString:="{0:0.00###}")> _
        Public Property costBasis As Decimal
            Get
                Return _costBasis
            End Get
            Set(value As Decimal)
                If costBasis <> value Then
                    _costBasis = value
                    NotifyChange("costBasis")
                End If
            End Set
        End Property

    Private _PricePaid As Decimal
    <Display(Name:="Avg Price Paid")>
    <DisplayFormat(DataFormatString:="{0:0.00###}")> _
            Property PricePaid As Decimal
            Get
                Return _PricePaid
            End Get
            Set(value As Decimal)
            If _PricePaid <> value Then
                _PricePaid = value
                NotifyChange("PricePaid")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Price, Bid and Ask have no setters, so RecaluteUsingCurrentQuote raises their notifications
    ''' when it updates the inner quote.
    ''' </summary>
    ReadOnly Property Price As Decimal
            Get
                Return _InnerQuote.lastTrade
            End Get
        End Property
        ReadOnly Property Bid As Decimal
            Get
                Return _InnerQuote.bid
            End Get
        End Property
        ReadOnly Property Ask As Decimal
            Get
                Return _InnerQuote.ask
            End Get
        End Property
        ''' <summary>
        ''' Stored on the inner quote's symbolDesc, so replacing the quote also replaces the
        ''' description.
        ''' </summary>
        <Display(Name:="Description", Description:="Text description of the position (i.e. company name).")> _
        Public Property description As String
            Get
                Return _InnerQuote.symbolDesc
            End Get
            Set(value As String)
                If _InnerQuote.symbolDesc <> value Then
                    _InnerQuote.symbolDesc = value
                    NotifyChange("description")
                End If
            End Set
        End Property
        ''' <summary>
        ''' NotSet is the default for a new position. CalculateSignedMarketValue treats it like
        ''' SHORT, because only LONG keeps a positive sign.
        ''' </summary>
        Public Enum EnumLongShort
            NotSet
            [LONG]
            [SHORT]
        End Enum
        ''' <summary>
        ''' Neither this method nor the longOrShort setter raises change notification.
        ''' </summary>
        Sub SetLongShort(ByVal SoldShort As Boolean)
            _longOrShort = GetLongShort(SoldShort)
        End Sub
        Function GetLongShort(ByVal SoldShort As Boolean) As EnumLongShort
            Return If(SoldShort, EnumLongShort.SHORT, EnumLongShort.LONG)
        End Function
        Private _longOrShort As EnumLongShort
        <Display(Name:="LongOrShort", Description:="")> _
          Public Property longOrShort As EnumLongShort
            Get
                Return _longOrShort
            End Get
            Set(value As EnumLongShort)
                _longOrShort = value
            End Set
        End Property
        ''' <summary>
        ''' For a Boolean, IsShort = Nothing means IsShort is False, so this matches short with
        ''' SHORT or not-short with LONG. A NotSet side never matches.
        ''' </summary>
        Function IsLongShortMatch(ByVal IsShort As Boolean) As Boolean
            Return (IsShort AndAlso longOrShort = EnumLongShort.SHORT) OrElse (IsShort = Nothing AndAlso longOrShort = EnumLongShort.LONG)
        End Function
        Private _marginable As Boolean
        <Display(Name:="Marginable", Description:="Value that Specifies whether the position will count toward your margin.")> _
        Public Property marginable As Boolean
            Get
                Return _marginable
            End Get
            Set(value As Boolean)
                _marginable = value
            End Set
        End Property
        Private _qty As Int64
        <Display(Name:="Quantity", Description:="The number of shares/lots.")> _
        <DisplayFormat(DataFormatString:="{0:n}")> _
        Public Property qty As Int64
            Get
                Return _qty
            End Get
            Set(value As Int64)
                ' Only the magnitude is stored, so -100 is kept as 100. The direction of the
                ' position is carried by longOrShort alone.
                value = System.Math.Abs(value)
                If _qty <> value Then
                    _qty = value
                    NotifyChange("qty")

                End If
            End Set
        End Property
        Private _marketValue As Decimal
        <Display(Name:="Market Value", Description:="The value of a position based on your quantity and previous close price.")> _
        <DisplayFormat(DataFormatString:="{0:0.00###}")> _
        Public Property marketValue As Decimal
            Get
                Return _marketValue
            End Get
            Set(value As Decimal)
                If _marketValue <> value Then
                    _marketValue = value
                    NotifyChange("marketValue")
                End If
            End Set
        End Property
        <Display(Name:="Symbol", Description:="The market trading symbol for the option.")> _
        Public Property Symbol As String Implements Interfaces.IRecaluteUsingCurrentQuote.Symbol
            Get
                Return _InnerQuote.symbol
            End Get
            Set(value As String)
                ' The symbol is trimmed before comparing, so " ABC " and "ABC" count as equal and
                ' raise no notification. The notification name is lowercase "symbol".
                If value <> Nothing Then value = value.Trim
                If _InnerQuote.symbol <> value Then
                    _InnerQuote.symbol = value
                    NotifyChange("symbol")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Updates the last trade without raising the Price notification.
        ''' </summary>
        Sub SetCurrentPrice(ByVal e As Decimal)
            _InnerQuote.lastTrade = e
        End Sub


        ''' <summary>
        ''' typeCode, callPut, strikePrice and the exp fields write straight through to the inner
        ''' quote without notification. RecaluteUsingCurrentQuote raises their notifications itself
        ''' when it fills them.
        ''' </summary>
        <Display(Name:="Type Code", Description:="The type of derivative.")> _
        Public Property typeCode As Quote.Enumtype
            Get
                Return _InnerQuote.type
            End Get
            Set(value As Quote.Enumtype)
                _InnerQuote.type = value
            End Set
        End Property
        Function IsTheSameByQuote(ByVal q As Quote) As Boolean
            Return q.IsTheSame(InnerQuote)
        End Function

        <Display(Name:="Call Put", Description:="Specifies whether options are being bought (call) or sold (put), as specified in the option order.")> _
        Public Property callPut As OptionChainBase.EnumchainType
            Get
                Return _InnerQuote.OptionType
            End Get
            Set(value As OptionChainBase.EnumchainType)
                _InnerQuote.OptionType = value
            End Set
        End Property
        <Display(Name:="Strike Price", Description:="The strike price for the option, as specified in the option contract.")> _
        Public Property strikePrice As Decimal
            Get
                Return _InnerQuote.strikePrice
            End Get
            Set(value As Decimal)
                _InnerQuote.strikePrice = value
            End Set
        End Property
        <Display(Name:="Exp Year", Description:="The year the option will expire, as specified in the option contract.")> _
        Public Property expYear As Integer
            Get
                Return _InnerQuote.expirationYear
            End Get
            Set(value As Integer)
                _InnerQuote.expirationYear = value
            End Set
        End Property
        <Display(Name:="Exp Month", Description:="The month the option will expire, as specified in the option contract.")> _
        Public Property expMonth As Integer
            Get
                Return _InnerQuote.expirationMonth
            End Get
            Set(value As Integer)
                _InnerQuote.expirationMonth = value
            End Set
        End Property

        <Display(Name:="Exp Day", Description:="The day the option will expire, as specified in the option contract.")> _
        Public Property expDay As Integer
            Get
                Return _InnerQuote.expirationDay
            End Get
            Set(value As Integer)
                _InnerQuote.expirationDay = value
            End Set
        End Property

    ''' <summary>
    ''' Column names shown by default, matched by name against the properties above.
    ''' </summary>
    Public Overrides Function GetDefaultColumns() As List(Of String)
        Return {"symbol", "description", "accountID", "qty", "costBasis", "marketValue", "callPut", "expMonth", "expDay", "expYear", "longOrShort", "typeCode"}.ToList
    End Function
    ''' <summary>
    ''' Passes the absolute quantity, the short flag and the quote's multiplier to MarketMath, then
    ''' negates the result for any side other than LONG. If MarketMath returns 2000, a LONG gets
    ''' 2000 and a SHORT gets -2000. CInt throws OverflowException when the quantity exceeds the
    ''' Int32 range.
    ''' </summary>
    Private Function CalculateSignedMarketValue(ByVal price As Decimal) As Decimal
        Return MarketMath.CalulateMarketValue(price, CInt(System.Math.Abs(qty)), longOrShort = EnumLongShort.SHORT, _InnerQuote.Multiplier) * (If(longOrShort = EnumLongShort.LONG, 1, -1))

    End Function
    ''' <summary>
    ''' The same calculation applied to the average price paid gives the cost side of every gain
    ''' figure.
    ''' </summary>
    Function GetCostBasisMartketValue() As Decimal
        Return CalculateSignedMarketValue(PricePaid)
    End Function
        Function IsOption() As Boolean
            Return _InnerQuote.IsOption
        End Function


        Sub RecaluteUsingCurrentQuote(ByVal q As Quote) Implements Interfaces.IRecaluteUsingCurrentQuote.RecaluteUsingCurrentQuote

            Try


                ' For a Boolean, comparing with Nothing means False, so nothing changes until the
                ' quote reports ready data.
                If q.IsDataReady = Nothing Then Exit Sub

                ' The multiplier must be copied before any value calculation, because
                ' CalculateSignedMarketValue reads _InnerQuote.Multiplier.
                _InnerQuote.MinTick = q.MinTick
                _InnerQuote.Multiplier = q.Multiplier
                If _InnerQuote.lastTrade <> q.lastTrade Then
                    _InnerQuote.lastTrade = q.lastTrade
                    NotifyChange("Price")
                End If
                If _InnerQuote.bid <> q.bid Then
                    _InnerQuote.bid = q.bid
                    NotifyChange("Bid")
                End If
                If _InnerQuote.ask <> q.ask Then
                    _InnerQuote.ask = q.ask
                    NotifyChange("Ask")
                End If

                If description = Nothing Then description = q.symbolDesc
                ' Multiplying by mult cancels the sign applied in CalculateSignedMarketValue. A
                ' SHORT value of -500 becomes 500, so cost and market values below are unsigned
                ' for both sides.
                Dim mult As Integer = If(longOrShort = EnumLongShort.LONG, 1, -1)


                Dim costBasisValue As Decimal = GetCostBasisMartketValue() * mult
                ' Falls back to the previous close when there is no last trade above zero.
                marketValue = CalculateSignedMarketValue(If(q.lastTrade > Nothing, q.lastTrade, q.prevClose)) * mult
                ' A long position is valued at the bid and a short at the ask, the prices at which
                ' it could be closed now.
                Dim exitPrice As Decimal = If(longOrShort = EnumLongShort.LONG, q.bid, q.ask)


                ' This exit value feeds only the unrealized gain figures. GainN and GainPCTN use
                ' the last-trade market value instead.
                Dim exitMarketValue As Decimal = CalculateSignedMarketValue(exitPrice) * mult


                ' For a LONG with cost 1000 and market value 1200, GainN is 200, and the colour
                ' notification turns the brush green.
                GainN = marketValue - costBasisValue

                ' The percentage from MarketMath is negated for non-LONG sides.
                GainPCTN = MarketMath.PercentageChange(costBasisValue, marketValue) * mult
                UnrealizedGain = exitMarketValue - costBasisValue


                Unrealized_PCT_Gain = MarketMath.PercentageChange(costBasisValue, exitMarketValue) * mult


                ' The quote's change is treated as a price, so the intraday figure is that change
                ' scaled through the same quantity and multiplier, with the side's sign.
                GainIntradayN = CalculateSignedMarketValue(q.Change) * mult
                GainIntradayPCTN = q.ChangePCTN * mult


                'show all values formated
                Gain = FormatCurrency(GainN, 2, TriState.True, TriState.False, TriState.UseDefault)
                ' The string is the decimal's default text followed by " %", with no rounding
                ' applied.
                GainPCT = GainPCTN & " %"
                GainIntraday = FormatCurrency(GainIntradayN, 2, TriState.True, TriState.False, TriState.UseDefault)
                GainIntradayPCT = GainIntradayPCTN & " %"


                ' The type is overwritten on every update. The option contract details are copied
                ' only once, when expDay is still zero and the incoming quote is an option.
                typeCode = q.type
                If expDay = Nothing AndAlso q.IsOption Then
                    expDay = q.expirationDay
                    expMonth = q.expirationMonth
                    expYear = q.expirationYear
                    strikePrice = q.strikePrice
                    callPut = q.OptionType

                    ' Raised by hand because the pass-through setters above do not notify.
                    NotifyChange("expDay")
                    NotifyChange("expMonth")
                    NotifyChange("expYear")
                    NotifyChange("strikePrice")
                    NotifyChange("callPut")
                    NotifyChange("typeCode")
                End If
            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' Computes the quantity-weighted average price, then adds the quantities. For example, 100
        ''' at 10 merged with 50 at 16 gives (1000 + 800) / 150 = 12 and a quantity of 150. If both
        ''' quantities are zero, the Decimal division throws DivideByZeroException.
        ''' </summary>
        Sub Append(ByVal a As AccountPosition)
            PricePaid = ((PricePaid * qty) + (a.PricePaid * a.qty)) / (qty + a.qty)
            qty += a.qty
        End Sub
#End Region
    End Class
End Namespace
