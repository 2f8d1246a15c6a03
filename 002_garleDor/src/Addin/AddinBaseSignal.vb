' Defines the base for signal add-ins and the item type a signal emits. SignalBase.GetData returns
' an empty SignalOutput unless a subclass overrides it. Each signal is a SignalOutputItem: a dated
' value from TechnicalOutputItem, tagged as buy, sell or neutral.
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Xml.Serialization

Namespace Addin
''' <summary>
''' The baseclass of all Signal Addins
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public MustInherit Class SignalBase
    Inherits AddinBase
    Implements ISignalAddin


    ''' <summary>
    ''' Called to get the values of the Technical Study
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetData(ByVal e As SignalInput) As SignalOutput Implements ISignalAddin.GetData
        ' The default yields no signals, so a subclass must override this to produce any.
        Return New SignalOutput
    End Function

End Class



<Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class SignalOutputItem
    Inherits TechnicalOutputItem
    Public Enum EnumSignalType
        Buy = 1
        Sell = 2
        Neutral = 3
    End Enum

    Public Enum EnumSignalMinimalTypes
        Buy = 1
        Sell = 2
    End Enum

    Public Enum EnumSignalTypeWithAny
        Buy = 1
        Sell = 2
        Neutral = 3
        Any = 4
    End Enum

    ''' <summary>
    ''' Unlike the other enums, this one starts at zero, so an unset field of this type means
    ''' Buys_And_Sells.
    ''' </summary>
    Public Enum BuySellInclusionFilter
        Buys_And_Sells = 0 'default value
        Buys = 1 'only buys
        Sells = 2 'only sells 
        Buys__Sells__Neutrals = 3
    End Enum
    Public Sub New()
    End Sub
    Public Sub New(ByVal p As TechnicalOutputItem, ByVal i As EnumSignalType)
        Me.SignalType = i
        Me.Date = p.Date
        Me.Value = p.Value
    End Sub

    ''' <summary>
    ''' The price is picked by side: Buy and Neutral take the bar's Low, and Sell takes its High.
    ''' For example, a bar with Low 98 and High 102 gives 98 for Buy and 102 for Sell. Any other
    ''' enum value leaves Value at its default.
    ''' </summary>
    Public Sub New(ByVal p As Data.HistoricalDataPoint, ByVal i As EnumSignalType)
        Me.SignalType = i
        Me.Date = p.Date
        Select Case i
            Case EnumSignalType.Buy 'definition: buyside
                Me.Value = p.Low
            Case EnumSignalType.Neutral 'definition: still buyside
                Me.Value = p.Low
            Case EnumSignalType.Sell 'definition: sellside
                Me.Value = p.High
        End Select


    End Sub

    Public Sub New(ByVal v As Decimal, ByVal d As Date, ByVal i As EnumSignalType)
        Me.Date = d
        Me.Value = v
        Me.SignalType = i
    End Sub
    ''' <summary>
    ''' Defaults to Buy, so an item built with the parameterless constructor reports Buy until it is
    ''' set.
    ''' </summary>
    Dim _SignalType As EnumSignalType = EnumSignalType.Buy

    Public Property SignalType() As EnumSignalType
        Get
            Return _SignalType
        End Get
        Set(ByVal value As EnumSignalType)
            _SignalType = value
        End Set
    End Property
End Class

End Namespace
