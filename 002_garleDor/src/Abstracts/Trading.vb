Imports garleDor.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices


Namespace Abstracts
<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
<Bindable(True)>
Public Class AverageTrueRangeRequest
    Public Property Symbol As String
    Public Property Interval As garleDor.Data.HistQuoteDataBaseRequest.EnumBarInterval = HistQuoteDataBaseRequest.EnumBarInterval._1_Minute
    Public Property True_Range_Type As garleDor.Data.HistoricalDataPoint.EnumTrueRangeType = garleDor.Data.HistoricalDataPoint.EnumTrueRangeType.CL_Minus_PC
    ''' <summary>
    ''' PreviousDays defaults to one day.
    ''' </summary>
    Public Property PreviousDays As Integer = 1

    Public ReadOnly Property GroupID As String
        Get
            ' Enums are written as their numeric values; for example, Symbol "ABC" with an
            ' interval value of 1 and a range type value of 0 gives "ABC_ATR_1_0".
            Return Me.Symbol & "_ATR_" & CInt(Me.Interval).ToString & "_" & CInt(Me.True_Range_Type).ToString
        End Get
    End Property

End Class

<Serializable()>
<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
<Bindable(True)>
Public NotInheritable Class TickRequest
    Public Property Symbol As String
    Public Property MaxTicks As Integer
End Class

<Serializable()>
<ComVisible(True)>
<Bindable(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public NotInheritable Class TickChain
    Public Property Symbol As String
    ''' <summary>
    ''' Items starts as an empty list.
    ''' </summary>
    Public Property Items As New List(Of Tick)
    Public Property MaxTicks As Integer

    ''' <summary>
    ''' This constructor leaves MaxTicks at 0.
    ''' </summary>
    Public Sub New(e As String)
        Me.Symbol = e
    End Sub

    Public Sub New(e As TickRequest)
        Me.Symbol = e.Symbol
        Me.MaxTicks = e.MaxTicks
    End Sub
End Class

<Serializable()>
<ClassInterface(ClassInterfaceType.AutoDual)>
<Bindable(True)>
<ComVisible(True)>
Public Class Tick
    Public Property Price As Decimal
    <DisplayFormat(DataFormatString:=CommonShared.DateTimeFormatToMilliseconds)>
    <Display(Name:="Date Time",
                 Description:="The date and time the quote request was processed by the system.")>
    Public Property Time As Date = Now()
    Public Property Volume As Decimal
    Public Property totalVolume As Decimal
    Public Property TickDir As Integer

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Volume is the change in cumulative volume since the previous tick, and the first tick takes
    ''' the whole total. For example, a previous tick at 10.00 with total 1000 and a quote at 10.05
    ''' with total 1250 gives Volume 250 and TickDir 1; a lower price gives -1 and an equal price
    ''' gives 0.
    ''' </summary>
    Public Sub New(e As Quote, preTick As Tick)
        Me.Price = e.lastTrade
        Me.Time = e.DateTime
        Me.totalVolume = e.totalVolume
        If preTick Is Nothing Then
            Me.Volume = e.totalVolume
            Me.TickDir = 0
        Else
            Me.Volume = e.totalVolume - preTick.totalVolume
            If preTick.Price < Me.Price Then
                Me.TickDir = 1
            ElseIf preTick.Price = Me.Price Then
                Me.TickDir = 0
            ElseIf preTick.Price > Me.Price Then
                Me.TickDir = -1
            End If
        End If
    End Sub

End Class
End Namespace
