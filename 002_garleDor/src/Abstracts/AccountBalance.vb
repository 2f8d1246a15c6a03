' Holds one account's balance snapshot as a bindable, serializable, COM-visible record built on
' AccountBase. Three nested enums classify account type, option level and day-trade status, and
' each has na as its first member, so na is also the default value. The properties carry Display
' attributes whose names and descriptions feed data-annotation tooling. Identity comes from
' IsTheSame, which BaseAbstract's Equals, CompareTo and FilterByAccount all route through, so two
' balances match when their accountID values agree.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices
Namespace Abstracts
''' <summary>
''' Serializable allows formatter persistence, AutoDual exposes the members to COM clients for both
''' early and late binding, and Bindable marks the class as a data-binding source.
''' </summary>
<Serializable>
<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
<Bindable(True)>
Public Class AccountBalance : Inherits AccountBase
    ''' <summary>
    ''' Cash or margin. AccountBalanceType has no initializer, so an unset value is na (0).
    ''' </summary>
    Public Enum EnumAccountBalanceType
        na
        CASH
        MARGIN
    End Enum
    ''' <summary>
    ''' Option approval level. optionLevel is initialized explicitly to na.
    ''' </summary>
    Public Enum EnumOptionLevel
        na
        LEVEL_1
        LEVEL_2
        LEVEL_3
        LEVEL_4
    End Enum
    ''' <summary>
    ''' Members keep their listed order, so their integer values run from 0 for na up to 7 for
    ''' CASH_ONLY. Reordering them changes any stored or serialized numeric value.
    ''' </summary>
    Public Enum EnumdtStatus
        na
        NOT_QUALIFIED
        QUALIFIED_4X
        MARGIN_CALL_2XD
        MARGIN_CALL_1XD
        MIN_EQUITY_CALL_1XK
        QUALIFIED_RESTRICTION
        CASH_ONLY
    End Enum
    ''' <summary>
    ''' Sets only BrokerID, which is inherited from the base chain. Every balance figure stays 0 and
    ''' every enum stays na.
    ''' </summary>
    Public Sub New(ByVal iBrokerID As String)
        Me.BrokerID = iBrokerID
    End Sub
    ''' <summary>
    ''' Parameterless constructor for serializers, binders and COM clients, which create instances
    ''' without arguments.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Hands the Account to AccountBase's constructor to initialize from it. The balance figures
    ''' declared here remain at their defaults.
    ''' </summary>
    Public Sub New(ByVal a As Account)
        MyBase.New(a)
    End Sub
    ''' <summary>
    ''' Display supplies the caption and description that DataAnnotations-aware grids and forms show
    ''' in place of the raw property name.
    ''' </summary>
    <Display(Name:="Account Type", Description:="The type of user account.")>
    Public Property AccountBalanceType As EnumAccountBalanceType
    <Display(Name:="Option Level", Description:="The option level of the account.")>
    Public Property optionLevel As EnumOptionLevel = EnumOptionLevel.na
    <Display(Name:="Cash Available for Withdrawal", Description:="The amount of cash available for withdrawal.")>
    Public Property cashAvailableForWithdrawal As Decimal
    <Display(Name:="Cash Call", Description:="The amount of cash or equivalent needed to meet the cash call.")>
    Public Property cashCall As Decimal
    <Display(Name:="Funds Withheld from Purchase Power", Description:="The total amount of funds withheld from the purchasing power.")>
    Public Property fundsWithheldFromPurchasePower As Decimal
    <Display(Name:="Funds Withheld From Withdrawal", Description:="The total amount of funds withheld from withdrawal.")>
    Public Property fundsWithheldFromWithdrawal As Decimal
    <Display(Name:="Net Account Value", Description:="The account value minus any margin debt.")>
    Public Property netAccountValue As Decimal
    <Display(Name:="Net Cash", Description:="The net cash amount held in the account.")>
    Public Property netCash As Decimal
    <Display(Name:="Sweep Deposit Amount", Description:="The amount held in the sweep deposit account.")>
    Public Property sweepDepositAmount As Decimal
    <Display(Name:="Total Long Value", Description:="The total value of securities that are held long in the account.")>
    Public Property totalLongValue As Decimal
    <Display(Name:="Total Securities Mkt Value", Description:="The total value of the securities held in the account.")>
    Public Property totalSecuritiesMktValue As Decimal
    <Display(Name:="Fed Call", Description:="The amount of cash or equivalent needed to meet the cash call.")>
    Public Property fedCall As Decimal
    <Display(Name:="Margin Balance", Description:="The margin buying power for the account.")>
    Public Property marginBalance As Decimal
    <Display(Name:="Margin Balance Withdrawal", Description:="The amount you can withdraw using the margin balance within the account.")>
    Public Property marginBalanceWithdrawal As Decimal
    <Display(Name:="Margin Equity", Description:="The amount of equity the margin balance is based on.")>
    Public Property marginEquity As Decimal
    <Display(Name:="Margin Equity Pct", Description:="The ratio of margin debt to the total value of the equity in the account.")>
    Public Property marginEquityPct As Decimal
    <Display(Name:="Marginable Securities", Description:="The amount of marginable securities held in the account.")>
    Public Property marginableSecurities As Decimal
    <Display(Name:="Max Available For Withdrawal", Description:="The total amount (cash + margin) available for withdrawal from the account.")>
    Public Property maxAvailableForWithdrawal As Decimal
    <Display(Name:="Min Equity Call", Description:="The amount of equity that is needed to deposit in order to meet the minimum amount of equity required for the account.")>
    Public Property minEquityCall As Decimal
    <Display(Name:="Non Marginable Securities And Options", Description:="The securities and options that are not marginable.")>
    Public Property nonMarginableSecuritiesAndOptions As Decimal
    <Display(Name:="Total Short Value", Description:="The total value of securities that are held short in the account.")>
    Public Property totalShortValue As Decimal
    <Display(Name:="Short Reserve", Description:="The amount reserved to cover the short positions in the account.")>
    Public Property shortReserve As Decimal
    ''' <summary>
    ''' Typed String, unlike the neighbouring Decimal amounts, so callers read and write it as text
    ''' and must parse it before doing arithmetic.
    ''' </summary>
    <Display(Name:="Day Trade Balance", Description:="The cash available for investment in a day trading account.")>
    Public Property dtBalance As String
    <Display(Name:="Day Trade Margin Balance", Description:="The margin available for investment in a day trading account.")>
    Public Property dtMarginBalance As Decimal
    <Display(Name:="Day Trade Marginable Securities", Description:="The amount of marginable securities held in a day trading account.")>
    Public Property dtMarginableSecurities As Decimal
    <Display(Name:="Day Trade Non Marginable Securities And Options", Description:="The amount of non-marginable securities and options held in a day trading account.")>
    Public Property dtNonMarginableSecuritiesAndOptions As Decimal
    <Display(Name:="Day Trade Status", Description:="The current status of a day trading account.")>
    Public Property dtStatus As EnumdtStatus = EnumdtStatus.na
    <Display(Name:="Cash Available For Investment", Description:="The total amount of cash available for investment in the account.")>
    Public Property cashAvailableForInvestment As Decimal
    <Display(Name:="Cash Balance", Description:="The amount of cash in the account.")>
    Public Property cashBalance As Decimal
    <Display(Name:="Settled Cash For Investment", Description:="The amount of settled cash in the account.")>
    Public Property settledCashForInvestment As Decimal
    <Display(Name:="Unsettled Cash For Investment", Description:="The amount of unsettled cash in the account.")>
    Public Property unSettledCashForInvestment As Decimal

    ''' <summary>
    ''' Matches on accountID alone and ignores every balance figure, so a refreshed snapshot of the
    ''' same account counts as the same item. CType throws InvalidCastException when e is not an
    ''' AccountBase. A Nothing e throws NullReferenceException when accountID is read.
    ''' </summary>
    Public Overrides Function IsTheSame(ByVal e As BaseAbstract) As Boolean
        Return accountID = CType(e, AccountBase).accountID
    End Function
End Class
End Namespace
