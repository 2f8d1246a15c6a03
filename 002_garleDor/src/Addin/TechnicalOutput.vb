' Holds the result of a technical study as named chains of dated values. TechnicalOutput collects
' TechnicalDataChain lines, each with its own pen and its own list of TechnicalOutputItem points.
' A chain is filled in one of two ways: by taking one price field from every bar of a historical
' chain, or by pairing an array of computed values with the bar dates that follow a start index.
' Items convert to drawing points, technical points or historical points.
Imports System.Runtime.InteropServices
Imports System.Windows.Media

Namespace Addin
''' <summary>
''' The output of a run of Technical Study
''' ''' </summary>
''' <remarks></remarks>
<Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public NotInheritable Class TechnicalOutput
    Inherits OutputTechnicalBase

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Wraps the chosen price field of every bar in a single chain titled Data.
    ''' </summary>
    Public Sub New(ByVal h As Data.HistoricalDataPointChain, ByVal e As Data.HistoricalDataPoint.EnumPricePointType)
        Me.Data.Add(New TechnicalDataChain("Data", h, e))
    End Sub
    Property Data As New List(Of TechnicalDataChain)


    ''' <summary>
    ''' True once at least one chain exists, even if that chain holds no points.
    ''' </summary>
    Public Overrides Function HasData() As Boolean
        Return (Me.Data.Count > 0)
    End Function
End Class

<Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public NotInheritable Class TechnicalDataChain
    Inherits DataChainBase


    Public Sub New(ByVal Title As String, ByVal h As Data.HistoricalDataPointChain, ByVal e As Data.HistoricalDataPoint.EnumPricePointType)
        Me.Title = Title
        Me.LoadData(h, e)
    End Sub

    Public Sub New(ByVal Title As String)
        Me.Title = Title
    End Sub

    ''' <summary>
    ''' Each chain gets its own olive pen of width one unless it is replaced.
    ''' </summary>
    Property Pen() As New Pen(New SolidColorBrush(Colors.Olive), 1)
    Property Data() As New List(Of TechnicalOutputItem)
    Property DoNotDisplayOnChart As Boolean

    Friend Sub LoadData(ByVal h As Data.HistoricalDataPointChain, ByVal e As Data.HistoricalDataPoint.EnumPricePointType)
        ' Adds one item per bar, in the chain's order, using the bar's date and the value of the
        ' requested price field.
        Me.Data.AddRange(h.Data.Select(Function(f As Data.HistoricalDataPoint) New TechnicalOutputItem(f.GetPricePointValue(e), f.Date)))
    End Sub

    ''' <summary>
    ''' Values are matched to bars starting at BeginIndex + 1, and at most Length values are taken.
    ''' For example, BeginIndex 4 and Length 3 with 10 values adds values 0, 1 and 2 on the dates of
    ''' bars 5, 6 and 7.
    ''' </summary>
    Public Sub LoadData(ByVal OriginalData As garleDor.Data.HistoricalDataPointChain, ByVal BeginIndex As Integer, ByVal Length As Integer, ByVal NewReturnValues As Double())
        Dim count As Integer = NewReturnValues.Count
        ' Nothing is added when the array is empty or when BeginIndex + 1 exceeds its count.
        If count > 0 AndAlso BeginIndex + 1 <= count Then
            Dim mycount As Integer = 0
            OriginalData.Data.Skip(BeginIndex + 1).ToList.ForEach(Sub(e)
                                                                      If mycount < Length Then
                                                                          Me.Data.Add(New TechnicalOutputItem(NewReturnValues(mycount), e.Date))
                                                                      End If
                                                                      ' The counter advances for every remaining bar, so
                                                                      ' bars past Length are still walked but ignored.
                                                                      mycount += 1
                                                                  End Sub)
        End If
    End Sub


End Class

<Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class TechnicalOutputItem
    Inherits Data.HistoricalDataPointBase

    Public Value As Decimal

    Public Sub New()
    End Sub

    Public Sub New(ByVal v As Decimal, ByVal d As DateTime)
        Me.Date = d
        Me.Value = v
    End Sub

    Public Sub New(ByVal e As Data.HistoricalDataPoint)
        Me.Date = e.Date
        Me.Value = e.Close
    End Sub

    Public Function ToPoint() As System.Drawing.PointF
        ' Both the tick count and the value are narrowed to Single, so nearby dates can map to the
        ' same X.
        Return New System.Drawing.PointF(CSng(Me.Date.Ticks), CSng(Me.Value))
    End Function

    Public Function ToTechnicalPoint() As TechnicalDataPoint
        ' Keeps the full tick count as the X value and widens Value to Double.
        Return New TechnicalDataPoint(Me.Date.Ticks, CDbl(Me.Value))
    End Function

    Public Function ToHistoricalDataPoint() As Data.HistoricalDataPoint
        Return New Data.HistoricalDataPoint(Me.Date, Me.Value)
    End Function
End Class


End Namespace
