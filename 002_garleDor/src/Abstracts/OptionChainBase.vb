' Models option-chain requests and responses. OptionChainSuperBase maps day, month and year onto
' the expiration fields and matches on the underlying symbol. OptionChainBase adds range and
' adjusted-option settings plus expiration filters, and OptionChain is a single contract that
' compares by symbol, expiration, type and strike and can turn itself into a Quote.
' OptionChainPair shows a call and a put at one strike side by side and colours each by whether
' the stock price puts it in the money, while OptionChainExpirationDate stands for one expiry of
' an underlier.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices
Imports garleDor.Interfaces
Imports garleDor.Tools

Namespace Abstracts
#Region "Request"
    <Serializable(), ComVisible(True), Bindable(False), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class OptionChainSuperBase
        Inherits Quote

        <Bindable(False)>
        Public Overrides ReadOnly Property ChangeColor As Windows.Media.SolidColorBrush
            Get
                ' Replaces Quote's colour with GetBasicColor passed through GetFadedColor at the
                ' maximum byte value.
                Return New Windows.Media.SolidColorBrush(ToolSet.GetFadedColor(GetBasicColor, Byte.MaxValue))
            End Get
        End Property

        <Bindable(False), Display(AutoGenerateField:=False)>
        Public Shadows Property day As Integer
            Get
                Return expirationDay
            End Get
            Set(ByVal value As Integer)
                expirationDay = value
            End Set

        End Property

        <Bindable(False), Display(AutoGenerateField:=False)>
        Public Shadows Property month As Integer
            Get
                Return expirationMonth
            End Get
            Set(ByVal value As Integer)
                expirationMonth = value
            End Set
        End Property

        <Bindable(False), Display(AutoGenerateField:=False)>
        Public Shadows Property year As Integer
            Get
                Return expirationYear
            End Get
            Set(ByVal value As Integer)
                expirationYear = value
            End Set

        End Property

        Public Function FilterByUnderLier(e As BaseAbstract) As Boolean
            ' Compares symbols ignoring case, so "spy" matches "SPY"; e must be an
            ' OptionChainSuperBase, or DirectCast throws InvalidCastException.
            Return String.Compare(symbol, DirectCast(e, OptionChainSuperBase).symbol, StringComparison.InvariantCultureIgnoreCase) = 0
        End Function

    End Class

    <Serializable(), ComVisible(True), Bindable(False), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class OptionChainBase
        Inherits OptionChainSuperBase

        Public Property RequiresStrikesOnly As Boolean

        Enum EnumOptionPeriodType
            All_Or_Any = 0
            Weekly = 1
            Monthly = 2
            Quarterly = 3
        End Enum

        <Serializable()>
        Public Enum EnumRange
            OUT_THE_MONEY = 0
            IN_THE_MONEY = 1
            NEAR_THE_MONEY = 2
            AT_THE_MONEY = 3
            MORE = 4
            ALL_THE_MONEY = 5
        End Enum

        Public Overloads Function FilterByOptionChainExpiration(e As BaseAbstract) As Boolean
            Dim Q = DirectCast(e, OptionChainBase)
            ' Requires the same symbol, ignoring case, and the same expiration month and year; the
            ' day is not compared, so expiries on the 15th and the 22nd of one month match.
            Return If(String.Compare(symbol, Q.symbol, StringComparison.InvariantCultureIgnoreCase) = 0, Q.expirationMonth = expirationMonth AndAlso Q.expirationYear = expirationYear, False)
        End Function

        Public Function FilterByOptionChainTypeAndExpiration(e As OptionChainBase) As Boolean
            ' OptionType is checked first, so a call never matches a put even when the expirations
            ' agree.
            Return e.OptionType = OptionType AndAlso FilterByOptionChainExpiration(e)
        End Function

        Public Sub New()
            ' New requests default to the whole money range and hide adjusted contracts.
            Range = EnumRange.ALL_THE_MONEY
            skipAdjusted = True
        End Sub

        Public Enum EnumchainType
            Na = 0
            [CALL] = 1
            PUT = 2
            CALLPUT = 3
        End Enum

        Public Shared Function ChainTypeToString(e As EnumchainType) As String
            ' Returns the member's name, so CALLPUT gives "CALLPUT"; a value with no matching
            ' member gives Nothing.
            Return [Enum].GetName(e.GetType, e)
        End Function

        Public Property Range As EnumRange

        <Display(Name:="Skip Adjusted", Description:="Value that either shows or does not show adjusted options. Adjusted options are defined as options that have undergone a change and the option contract has been amended to modify this change.")>
        Public Property skipAdjusted As Boolean

        Public Function ToExpirationDate() As Date
            ' Unset expiration fields are 0, which the Date constructor rejects with
            ' ArgumentOutOfRangeException.
            Return New Date(expirationYear, expirationMonth, expirationDay)
        End Function

    End Class

#End Region

    <Serializable(), ComVisible(True), Bindable(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class OptionChainRequest
        Inherits OptionChainBase

        ''' <summary>
        ''' Defaults to All_Or_Any, the zero member.
        ''' </summary>
        Public Property OptionPeriodType As EnumOptionPeriodType

    End Class

#Region "Response"

    <Serializable(), ComVisible(True), Bindable(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class OptionChainPair

        ''' <summary>
        ''' Starts as a fresh OptionChain so bindings can read a side before one is assigned.
        ''' </summary>
        Public Property CallSide As New OptionChain

        <Display(Name:="Strike")>
        Public Property strikePrice As Decimal

        Public Property PutSide As New OptionChain


        <Display(Name:="Chain Type", Description:="The type of option chain.")>
        Public Property chainType As OptionChainBase.EnumchainType = OptionChainBase.EnumchainType.CALLPUT

        <Bindable(False)>
        Public ReadOnly Property CallIsInTheMoneyColor As Windows.Media.SolidColorBrush
            Get
                Return New Windows.Media.SolidColorBrush(ToColor(CallIsInTheMoney))
            End Get
        End Property

        <Bindable(False)>
        Public ReadOnly Property PutIsInTheMoneyColor As Windows.Media.SolidColorBrush
            Get
                Return New Windows.Media.SolidColorBrush(ToColor(PutIsInTheMoney))
            End Get
        End Property

        Private Function ToColor(q As Boolean) As Windows.Media.Color
            ' In the money maps to blue and otherwise to white, both passed through GetFadedColor
            ' with 50.
            Return ToolSet.GetFadedColor(If(q, Windows.Media.Colors.Blue, Windows.Media.Colors.White), 50)
        End Function

        Sub New(calls As OptionChain, Puts As OptionChain)
            ' The strike comes from the call side only: the put's strike is not checked here, and
            ' a calls argument of Nothing throws.
            chainType = OptionChainBase.EnumchainType.CALLPUT
            CallSide = calls
            PutSide = Puts
            strikePrice = CallSide.strikePrice
        End Sub

        ''' <summary>
        ''' True when CurrentStockPrice is at or above the strike. At equality, both sides report
        ''' true.
        ''' </summary>
        Friend Function CallIsInTheMoney() As Boolean
            Return CurrentStockPrice >= strikePrice
        End Function

        ''' <summary>
        ''' With CurrentStockPrice 100 and strike 105, this returns True while CallIsInTheMoney
        ''' returns False.
        ''' </summary>
        Friend Function PutIsInTheMoney() As Boolean
            Return CurrentStockPrice <= strikePrice
        End Function

        ''' <summary>
        ''' Defaults to 0 until set. With a positive strike, that makes the call side false and the
        ''' put side true.
        ''' </summary>
        Friend CurrentStockPrice As Decimal

    End Class

    <Serializable(), ComVisible(True), Bindable(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class OptionChain
        Inherits OptionChainBase
        Implements IConvertToQuote

        Public Overrides Function IsTheSame(e As BaseAbstract) As Boolean
            ' Casts e to OptionChain, so passing any other BaseAbstract throws
            ' InvalidCastException.
            Return IsTheSame(DirectCast(e, OptionChain))
        End Function

        Public Overloads Function IsTheSame(e As OptionChain) As Boolean
            Return CompareTo(e) = 0
        End Function

        Public Overloads Overrides Function CompareTo(o As BaseAbstract) As Integer
            ' Returns only 0 for a match or -1 otherwise, never a positive value, so this tests
            ' equality and cannot order a sort.
            If o Is Nothing Then Return -1
            Dim q As OptionChain = DirectCast(o, OptionChain)
            Return If(StringEquals(symbol, q.symbol) AndAlso GetExpiration = q.GetExpiration AndAlso OptionType = q.OptionType AndAlso strikePrice = q.strikePrice, 0, -1)
        End Function

        Friend Function IsSameChainSetAndType(q As OptionChain) As Boolean
            ' Works like CompareTo but ignores strike, which groups every strike of one symbol,
            ' expiry and side.
            Return StringEquals(symbol, q.symbol) AndAlso GetExpiration = q.GetExpiration AndAlso OptionType = q.OptionType
        End Function

        Friend Function IsPaired(q As OptionChain) As Boolean
            ' Finds the opposite side at the same strike: a call and a put on one symbol and
            ' expiry at strike 50 pair up, while two calls do not.
            Return StringEquals(symbol, q.symbol) AndAlso GetExpiration = q.GetExpiration AndAlso OptionType <> q.OptionType AndAlso strikePrice = q.strikePrice
        End Function

        Public Function ToQuoteOptiontype() As EnumchainType
            ' Only CALL and PUT pass through; CALLPUT and Na both become Na.
            Select Case OptionType
                Case EnumchainType.CALL
                    Return EnumchainType.CALL

                Case EnumchainType.PUT
                    Return EnumchainType.PUT

                Case Else
                    Return EnumchainType.Na
            End Select
        End Function

        Public Function ConvertToQuote() As Quote Implements IConvertToQuote.ConvertToQuote
            ' Starts from this chain's own saved XML, then sets the underlier, the OPTN type and
            ' the option side in the initializer; ApplyFinalSettings runs only after those are in
            ' place.
            ConvertToQuote = New Quote(Save) With {
            .optionUnderlier = symbol,
            .type = Quote.Enumtype.OPTN,
            .OptionType = OptionType
        }

            ConvertToQuote.ApplyFinalSettings()
        End Function


    End Class

    <Serializable(), ComVisible(True), Bindable(False), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class OptionChainExpirationDate
        Inherits OptionChainSuperBase

        Public Overrides Function IsTheSame(e As BaseAbstract) As Boolean
            Return IsTheSame(DirectCast(e, OptionChainExpirationDate))
        End Function

        Public Overloads Function IsTheSame(e As OptionChainExpirationDate) As Boolean
            Return CompareTo(e) = 0
        End Function

        ''' <summary>
        ''' Unlike OptionChain, this ignores strike and type, so any two entries for one symbol and
        ''' expiration are the same.
        ''' </summary>
        Public Overloads Overrides Function CompareTo(o As BaseAbstract) As Integer
            If o Is Nothing Then
                Return -1
            End If
            Dim q As OptionChainExpirationDate = DirectCast(o, OptionChainExpirationDate)
            Return If(StringEquals(symbol, q.symbol) AndAlso Me.GetExpiration = q.GetExpiration, 0, -1)
        End Function

        Public Function GetDateDisplay() As String
            ' Month 3 and day 15 give "Mar 15' " followed by the year, with the month abbreviated
            ' by MonthName in the current culture.
            Return String.Format("{0} {1}' {2}", MonthName(expirationMonth, True), expirationDay, expirationYear)
        End Function

        Public Overrides Function IsValid() As Boolean
            ' Always valid, so no field checks apply to an expiry entry.
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Adds no members; only its type distinguishes it from OptionChainSuperBase.
    ''' </summary>
    <Serializable(), ComVisible(True), Bindable(False), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class OptionChainExpirationDateRequest
        Inherits OptionChainSuperBase

    End Class

#End Region

End Namespace
