' Holds a top-of-book snapshot: bid, ask, their sizes and cumulative volume. It is either copied
' from a Quote or filled through its properties. GetDatapoint lets a caller pick one value by
' enum, IsTheSame compares two snapshots, and IsValid requires both prices to be above zero.
Imports System.Runtime.InteropServices

Namespace Abstracts
<Serializable()>  _
<System.ComponentModel.Bindable(True)>  _
<ComVisible(True)> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public NotInheritable Class Level1Quote
    Inherits SubscriptionObject
    Implements garleDor.Interfaces.I_IsTheSame(Of Level1Quote)


    Sub New()


    End Sub

    Public Sub New(q As Quote)
        bid = q.bid
        Ask = q.ask
        Asksize = q.askSize
        BidSize = q.bidSize
        Volume = q.totalVolume
    End Sub

    Public Property Ask As decimal
    Public Property Bid As decimal
    Public Property Asksize As long
    Public Property BidSize As long
    Public Property Volume As long
    ''' <summary>
    ''' Stamped with local time when the object is constructed, including through the Quote-copying
    ''' constructor.
    ''' </summary>
    Public Property Created As DateTime = DateAndTime.Now

    ''' <summary>
    ''' Sizes and volume are widened from Long to Decimal. An enum value outside the handled cases
    ''' falls through to Nothing, giving an empty nullable rather than zero.
    ''' </summary>
    Public Overloads Function GetDatapoint(e As EnumLevel_1_DataPointType) As decimal?
        Select Case e
            Case EnumLevel_1_DataPointType.Ask
                Return Ask
            Case EnumLevel_1_DataPointType.Bid
                Return Bid
            Case EnumLevel_1_DataPointType.BidSize
                Return BidSize
            Case EnumLevel_1_DataPointType.AskSize
                Return Asksize
            Case EnumLevel_1_DataPointType.MidPoint
                ' Decimal arithmetic, so a bid of 10.00 and an ask of 10.02 give exactly 10.01.
                Return (Ask + Bid) / 2
            Case EnumLevel_1_DataPointType.Accumulated_Volume
                Return Volume
        End Select
        Return Nothing
    End Function

    Public Overloads Function IsTheSame(t As Level1Quote) As Boolean Implements garleDor.Interfaces.I_IsTheSame(Of Level1Quote).IsTheSame
        ' Created is not compared, so quotes that differ only in their timestamp count as the
        ' same.
        Return t.Bid = Bid AndAlso t.ask = Ask AndAlso t.asksize = Asksize AndAlso t.bidSize = bidSize AndAlso Volume = t.Volume
    End Function

    Public Overrides Function IsValid() As Boolean
        Return Bid > 0 AndAlso ask > 0
    End Function

    Public Enum EnumLevel_1_DataPointType As Integer
        Bid = 0
        Ask = 1
        MidPoint = 2
        BidSize = 3
        AskSize = 4
        Accumulated_Volume = 5
    End Enum
End Class
End Namespace
