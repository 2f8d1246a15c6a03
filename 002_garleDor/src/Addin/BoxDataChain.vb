' Builds price-level series as lists of PriceLevelOutputItem, each pairing a date with a Decimal
' value. A series is filled in one of two ways: by taking one price field, chosen by
' EnumPricePointType, from every point of a HistoricalDataPointChain, or by lining up a computed
' Double array with that chain's dates. PriceLevelDataChain and PriceLevelOutput hold such lists
' together with a drawing Pen, and PriceLevelInput carries a pen setting on the input side. Items
' convert to PointF or PriceLevelDataPoint, with the date's tick count as X and the value as Y.
Imports System.Windows.Media
Imports System.ComponentModel.DataAnnotations

Namespace Addin
<Serializable>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
<System.Runtime.InteropServices.ComVisible(True)>
Public Class PriceLevelDataChain
    Inherits DataChainBase

    Public Property Pen As New System.Windows.Media.Pen(New SolidColorBrush(Colors.Olive), 1) 'Defines the pen used to draw the indicator.

    Public Property Data As New List(Of PriceLevelOutputItem)


    Public Property DoNotDisplayOnChart As Boolean  'Control whether on not the indicator should be visible

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="Title"></param>
    ''' <param name="h"></param>
    ''' <param name="e"></param>
    Public Sub New(Title As String, h As Data.HistoricalDataPointChain, e As Data.HistoricalDataPoint.EnumPricePointType)
        ' MyBase.new runs first and then the Data and Pen initializers run, so Data is already an
        ' empty list when LoadData appends to it.
        MyBase.new()
        Me.Title = Title
        LoadData(h, e)
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="Title"></param>
    Public Sub New(Title As String)
        MyBase.new()
        Me.Title = Title
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        MyBase.new()
        Me.Title = "New data"
    End Sub
    ''' <summary>
    ''' Load datas from other candares like open, close, high, low, median, medianclose, next close, next open
    ''' </summary>
    ''' <param name="h"></param>
    ''' <param name="e"></param>
    ''' 
    Friend Sub LoadData(h As Data.HistoricalDataPointChain, e As Data.HistoricalDataPoint.EnumPricePointType)
        ' Appends instead of replacing: existing items stay, and each point of h adds one item in
        ' h's order, so calling this twice duplicates the series.
        Me.Data.AddRange(h.Data.Select(Function(d) New PriceLevelOutputItem(d.GetPricePointValue(e), d.Date)))
    End Sub

    ''' <summary>
    ''' Update the datat with new datas
    ''' </summary>
    ''' <param name="OriginalData"></param>
    ''' <param name="BeginIndex"></param>
    ''' <param name="Length"></param>
    ''' <param name="NewReturnValues"></param>
    Public Sub LoadData(OriginalData As garleDor.Data.HistoricalDataPointChain, BeginIndex As Integer, Length As Integer, NewReturnValues As Double())
        Dim count = NewReturnValues.Count

        ' Rejects an empty array and any BeginIndex past the array's end; for example, with 3
        ' values BeginIndex 2 passes (3 <= 3) but BeginIndex 3 does not.
        If count > 0 AndAlso (BeginIndex + 1) <= count Then
            Dim i = 0
            ' Value i belongs to the point at position BeginIndex + 1 + i; for example, BeginIndex
            ' 2, Length 3 and a six-point chain pair values 0, 1 and 2 with points 3, 4 and 5.
            Dim h As List(Of Data.HistoricalDataPoint) = OriginalData.Data.Skip(BeginIndex + 1).ToList
            h.ForEach(Sub(d)
                          ' Points past Length are still visited and only advance i, so nothing is
                          ' added for them.
                          If i < Length Then
                              Me.Data.Add(New PriceLevelOutputItem(CDec(NewReturnValues(i)), d.Date))
                          End If
                          i += 1
                      End Sub)
        End If
    End Sub


End Class
<Serializable>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
<System.Runtime.InteropServices.ComVisible(True)>
Public Class PriceLevelInput
    Inherits InputIndicatorBase


    ''' <summary>
    ''' Display Order 10000 places this property after those with a lower Order wherever the Display
    ''' attribute's ordering is applied.
    ''' </summary>
    <Display(Order:=10000)>
    Public Overridable Property Price_Level_Pen As System.Windows.Media.Pen = New System.Windows.Media.Pen(New SolidColorBrush(Colors.Black), 1)

    Public Overrides Function SupportsPropertyExtensionOutputValuefeatures() As Boolean
        Return True
    End Function

End Class

<Serializable>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
<System.Runtime.InteropServices.ComVisible(True)>
Public NotInheritable Class PriceLevelOutput
    Inherits OutputTechnicalBase

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="h"></param>
    ''' <param name="e"></param>
    Public Sub New(h As Data.HistoricalDataPointChain, e As Data.HistoricalDataPoint.EnumPricePointType)
        MyBase.New()
        ' Same projection as PriceLevelDataChain.LoadData: one item per point, with the value from
        ' GetPricePointValue(e) and the point's date.
        Me.Data.AddRange(h.Data.Select(Function(d) New PriceLevelOutputItem(d.GetPricePointValue(e), d.Date)))
    End Sub

    Public Overrides Function HasData() As Boolean
        ' Returns True as soon as one item exists; the Pen plays no part in this check.
        Return Me.Data.Count > 0
    End Function

    Public Property Data As New List(Of PriceLevelOutputItem)

    ''' <summary>
    ''' Rendering
    ''' </summary>
    Public Property Pen As New System.Windows.Media.Pen(New SolidColorBrush(Colors.Black), 1)


End Class

<Serializable>
<System.Runtime.InteropServices.ComVisible(True)>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
Public Class PriceLevelOutputItem
    Inherits garleDor.Data.HistoricalDataPointBase

    Public Sub New()

    End Sub

    Public Sub New(v As Decimal, d As DateTime)
        Me.Date = d
        Me.Value = v
    End Sub

    Public Sub New(e As SignalOutputItem)
        Me.Date = e.Date
        Me.Value = e.Value
    End Sub

    Public Sub New(e As Data.HistoricalDataPoint)
        Me.Date = e.Date
        ' Takes only the Close price, which CDec converts to the Decimal Value.
        Me.Value = CDec(e.Close)
    End Sub

    Public Function ToPoint() As System.Drawing.PointF
        ' X is the date's tick count narrowed to Single, and Y is the Decimal value as Single.
        Return New System.Drawing.PointF(CSng(Me.Date.Ticks), Convert.ToSingle(Me.Value))
    End Function


    Public Function ToPriceLevelPoint() As PriceLevelDataPoint
        ' Uses the same X/Y mapping as ToPoint, but at Double precision.
        Return New PriceLevelDataPoint(Me.Date.Ticks, Convert.ToDouble(Me.Value))
    End Function

    Public Value As Decimal
End Class

<Serializable>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
<System.Runtime.InteropServices.ComVisible(True)>
Public Class PriceLevelDataPoint

    ''' <summary>
    ''' There is no parameterless constructor, so every instance receives both coordinates when
    ''' created.
    ''' </summary>
    Public Sub New(ex As Double, ey As Double)
        Me.X = ex
        Me.Y = ey
    End Sub

    Public X As Double
    Public Y As Double


End Class
End Namespace
