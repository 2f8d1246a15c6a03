Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows.Media

Namespace Abstracts
''' <summary>
''' A symbol's market data: its prices, sizes and volume, and for an option its underlier, side,
''' strike and expiration.
''' </summary>
<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
<Bindable(True)>
Public Class Quote
    Inherits BaseAbstract

    ''' <summary>
    ''' Holds one instrument's identity and market data, and derives values from them: a price by
    ''' price type, the expiration date, a color for the change, and an option's fields read from
    ''' its symbol. ConvertFromOptionSymbology sets the type and expiration that ApplyFinalSettings
    ''' then reads to set the multiplier and days to expiration, so the parse has to run first for a
    ''' symbol-only option. SaveMinimum writes just the identity, and IsTheSame compares just that
    ''' identity, ignoring prices.
    ''' </summary>
    Public Enum Enumtype
        EQ = 0
        OPTN = 1
    End Enum

    Public Sub New()
    End Sub

    Public Sub New(ByVal e As XElement)
        Me.Load(e)
    End Sub

#Region "Identity"
    <Display(Name:="Symbol", Description:="The market symbol.")>
    Public Property symbol As String
    <Display(Name:="Description", Description:="The symbol's description.")>
    Public Property symbolDesc As String
    <Display(Name:="Company", Description:="The company's name.")>
    Public Property companyName As String
    ''' <summary>
    ''' A new quote is an equity until its type is set or an option symbol is parsed.
    ''' </summary>
    <Display(Name:="Type", Description:="Equity or option.")>
    Public Property type As Enumtype = Enumtype.EQ

    <Display(Name:="Underlier", Description:="The underlying symbol of an option.")>
    Public Property optionUnderlier As String
    <Display(Name:="Option Type", Description:="Call or put.")>
    Public Property OptionType As OptionChainBase.EnumchainType
    <Display(Name:="Strike Price", Description:="The strike price of an option.")>
    Public Property strikePrice As Decimal
    <Display(AutoGenerateField:=False), Bindable(False)>
    Public Property expirationDay As Integer
    <Display(AutoGenerateField:=False), Bindable(False)>
    Public Property expirationMonth As Integer
    <Display(AutoGenerateField:=False), Bindable(False)>
    Public Property expirationYear As Integer
    ''' <summary>
    ''' Set by ApplyFinalSettings for an option with a known expiration; it turns negative once the
    ''' date has passed.
    ''' </summary>
    <Display(Name:="Days To Expiration", Description:="Days left until the option expires.")>
    Public Property daysToExpiration As Integer

    ''' <summary>
    ''' Defaults are a tick of 0.01 and a multiplier of 1; ApplyFinalSettings sets the multiplier to
    ''' 100 for options.
    ''' </summary>
    <Display(AutoGenerateField:=False), Bindable(False)>
    Public Property MinTick As Decimal = 0.01D
    <Display(AutoGenerateField:=False), Bindable(False)>
    Public Property Multiplier As Decimal = 1D
#End Region

#Region "Market data"
    <Display(Name:="Bid")>
    Public Property bid As Decimal
    <Display(Name:="Ask")>
    Public Property ask As Decimal
    ''' <summary>
    ''' Halfway between bid and ask: the price a Mid trigger condition reads by this name.
    ''' </summary>
    <Display(Name:="Mid")>
    Public ReadOnly Property mid As Decimal
        Get
            ' Computed on each read from the current bid and ask, so it never lags them: bid 10.00
            ' and ask 10.10 read as 10.05.
            Return GetPriceFromPriceType(CommonShared.EnumQuotePriceType.Mid)
        End Get
    End Property
    <Display(Name:="Bid Size")>
    Public Property bidSize As Long
    <Display(Name:="Ask Size")>
    Public Property askSize As Long
    <Display(Name:="Last", Description:="The last trade price.")>
    Public Property lastTrade As Decimal
    <Display(Name:="Previous Close")>
    Public Property prevClose As Decimal
    <Display(Name:="Change", Description:="Last trade less the previous close.")>
    Public Property Change As Decimal
    <Display(Name:="Change %", Description:="The change in percent of the previous close.")>
    Public Property ChangePCTN As Decimal
    <Display(Name:="Volume")>
    Public Property totalVolume As Long
    <Display(Name:="Date Time", Description:="The time of the quote.")>
    Public Property DateTime As Date
    <Display(AutoGenerateField:=False), Bindable(False)>
    Public Property IsDataReady As Boolean
#End Region

    Public Function IsOption() As Boolean
        Return type = Enumtype.OPTN
    End Function

    ''' <summary>
    ''' Date.MinValue while the expiration is not set.
    ''' </summary>
    Public Function GetExpiration() As Date
        ' Any zero part means unset, and checking first keeps the Date constructor from throwing
        ' ArgumentOutOfRangeException on a zero month or day.
        If expirationYear = 0 OrElse expirationMonth = 0 OrElse expirationDay = 0 Then Return Date.MinValue
        ' Non-zero parts that form no real date, such as month 13, still throw here.
        Return New Date(expirationYear, expirationMonth, expirationDay)
    End Function

    Public Function GetPriceFromPriceType(ByVal e As CommonShared.EnumQuotePriceType) As Decimal
        Select Case e
            Case CommonShared.EnumQuotePriceType.Bid
                Return bid
            Case CommonShared.EnumQuotePriceType.Ask
                Return ask
            Case CommonShared.EnumQuotePriceType.Mid
                ' Before any quote arrives, bid and ask are 0, so the mid is 0 too.
                Return (bid + ask) / 2
            Case CommonShared.EnumQuotePriceType.Mid_If_Last_is_Outside_Spread
                ' Last is replaced only when it lies outside the spread: with bid 10.00 and ask
                ' 10.10, a last of 10.20 gives 10.05, while a last of 10.07 is returned as is.
                If lastTrade < bid OrElse lastTrade > ask Then Return (bid + ask) / 2
                Return lastTrade
            Case Else
                ' Every other price type reads the last trade.
                Return lastTrade
        End Select
    End Function

    ''' <summary>
    ''' Only what names the instrument: symbol, type and the option's identity.
    ''' </summary>
    Public Function SaveMinimum() As XElement
        ' The element is named by the runtime type's full name, so a derived quote saves under its
        ' own type name.
        Dim Q = CreateNewByName(Me.GetType.FullName)
        SaveAttribute(Q, NameOf(symbol), symbol)
        ' Enums are stored as integers, so reordering the enum's members would change what saved
        ' values mean.
        SaveAttribute(Q, NameOf(type), CStr(CInt(type)))
        ' Option fields are written only for options, so for an equity they stay out even when
        ' set.
        If IsOption() Then
            SaveAttribute(Q, NameOf(optionUnderlier), optionUnderlier)
            SaveAttribute(Q, NameOf(OptionType), CStr(CInt(OptionType)))
            SaveAttribute(Q, NameOf(strikePrice), CStr(strikePrice))
            SaveAttribute(Q, NameOf(expirationDay), CStr(expirationDay))
            SaveAttribute(Q, NameOf(expirationMonth), CStr(expirationMonth))
            SaveAttribute(Q, NameOf(expirationYear), CStr(expirationYear))
        End If
        Return Q
    End Function

    ''' <summary>
    ''' An option trades in contracts of 100 shares, and its days to expiration follow from its date.
    ''' </summary>
    Public Sub ApplyFinalSettings()
        If IsOption() Then
            Multiplier = 100D
            ' Days are counted from the local date, not the market's time zone: an expiration of
            ' 2016-07-15 seen on 2016-07-10 gives 5.
            If GetExpiration() <> Date.MinValue Then daysToExpiration = GetExpiration().Subtract(Now.Date).Days
        End If
    End Sub

    ''' <summary>
    ''' Reads this quote's own symbol when it is an option symbol.
    ''' </summary>
    Public Sub ConvertFromOptionSymbology()
        ConvertFromOptionSymbology(Me, symbol)
    End Sub

    ''' <summary>
    ''' Reads an option symbol such as SPY160715C00213000: underlier SPY, expiration 2016-07-15,
    ''' a call, strike 213.000. Any other symbol leaves q as it is.
    ''' </summary>
    Public Shared Sub ConvertFromOptionSymbology(ByVal q As Quote, ByVal s As String)
        ' Nothing or an empty string returns at once, leaving q unchanged.
        If s = Nothing Then Return
        ' The pattern is letters or dots, then a two-digit year, month and day, a C or P, and
        ' eight digits of strike; it is anchored at both ends, so any extra text inside the
        ' trimmed symbol makes the match fail.
        Dim m As Match = Regex.Match(s.Trim, "^([A-Za-z.]+)(\d{2})(\d{2})(\d{2})([CcPp])(\d{8})$")
        If Not m.Success Then Return
        q.symbol = s.Trim
        q.optionUnderlier = m.Groups(1).Value
        ' Two-digit years are read as 2000 to 2099.
        q.expirationYear = 2000 + CInt(m.Groups(2).Value)
        q.expirationMonth = CInt(m.Groups(3).Value)
        q.expirationDay = CInt(m.Groups(4).Value)
        q.OptionType = If(m.Groups(5).Value.ToUpper = "C", OptionChainBase.EnumchainType.CALL, OptionChainBase.EnumchainType.PUT)
        ' The eight digits hold the strike times 1000: 00213000 gives 213.
        q.strikePrice = CDec(m.Groups(6).Value) / 1000D
        ' Multiplier and days to expiration are left as they are here; ApplyFinalSettings derives
        ' them.
        q.type = Enumtype.OPTN
    End Sub

    ''' <summary>
    ''' Green when up, red when down, gray when unchanged.
    ''' </summary>
    Public Function GetBasicColor() As Color
        ' A change of exactly 0, as on a quote never updated, gives gray.
        Return If(Change > 0, Colors.Green, If(Change < 0, Colors.Red, Colors.Gray))
    End Function

    <Bindable(False), Display(AutoGenerateField:=False)>
    Public Overridable ReadOnly Property ChangeColor As SolidColorBrush
        Get
            ' A new brush is built on each read from the current Change.
            Return New SolidColorBrush(GetBasicColor)
        End Get
    End Property

    ''' <summary>
    ''' The same instrument: symbol, and for an option its side, strike and expiration.
    ''' </summary>
    Public Overrides Function IsTheSame(ByVal e As BaseAbstract) As Boolean
        ' Nothing or any object that is not a Quote is never the same.
        Dim q = TryCast(e, Quote)
        If q Is Nothing Then Return False
        ' Equities match on symbol alone, whatever their prices; options must also agree on side,
        ' strike and expiration date, and an option never matches an equity with the same symbol.
        Return CommonShared.StringEquals(symbol, q.symbol) AndAlso type = q.type AndAlso
            (Not IsOption() OrElse (OptionType = q.OptionType AndAlso strikePrice = q.strikePrice AndAlso GetExpiration() = q.GetExpiration()))
    End Function

End Class
End Namespace
