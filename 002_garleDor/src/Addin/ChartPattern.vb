' Defines the chart-pattern add-in contract: a base class whose GetData returns an empty
' ChartPatternOutput until a subclass overrides it, an output that reports data only once it holds
' items, and items that each carry a start point and an end point. Items built from a single price
' or output value put both points on the same date and value. A pattern segment therefore starts
' as a single point, and callers widen it by editing StartPoint or EndPoint.
Namespace Addin
<Serializable()> _
Public MustInherit Class ChartPatternBase
    Inherits garleDor.Addin.AddinBase
    Implements IChartPatternAddin

    Public Overridable Function GetData(e As ChartPatternInput) As ChartPatternOutput Implements IChartPatternAddin.GetData
        Return New ChartPatternOutput
    End Function
End Class

<Serializable, _
   System.Runtime.InteropServices.ComVisible(True), _
   System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public NotInheritable Class ChartPatternOutput
    Inherits OutputTechnicalBase

    ''' <summary>
    ''' True once at least one item has been added; a fresh output, such as the one the base GetData
    ''' returns, reports False.
    ''' </summary>
    Overrides Function HasData() As Boolean
        Return Data.Count > 0
    End Function

    Property Flag_Color As System.Windows.Media.Color = Windows.Media.Colors.Purple

    Property Data As New System.Collections.Generic.List(Of ChartPatternOutputItem)
End Class

<Serializable, _
   System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual), _
   System.Runtime.InteropServices.ComVisible(True)> _
Public NotInheritable Class ChartPatternOutputItem
    Inherits Abstracts.BaseAbstract


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Uses the bar's closing price, so both points sit at (e.Date, e.Close).
    ''' </summary>
    Public Sub New(ByVal e As Data.HistoricalDataPoint)
        MyBase.New()
        Me.LoadPointsFromDecimal(e.Date, e.Close)
    End Sub
    Public Sub New(ByVal e As TechnicalOutputItem)
        MyBase.New()
        Me.LoadPointsFromDecimal(e)
    End Sub

    Property StartPoint As New TechnicalOutputItem

    Property EndPoint As New TechnicalOutputItem

    Function PointsAreTheSame() As Boolean
        Return Me.StartPoint.Date = Me.EndPoint.Date AndAlso Me.EndPoint.Value = Me.StartPoint.Value
    End Function


    Sub LoadPointsFromDecimal(ByVal e As TechnicalOutputItem)
        Me.LoadPointsFromDecimal(e.Date, e.Value)
    End Sub
    Sub LoadPointsFromDecimal(ByVal e As Date, ByVal value As Decimal)
        With Me.StartPoint
            .Date = e
            .Value = value
        End With

        With Me.EndPoint
            .Date = e
            .Value = value
        End With
    End Sub
End Class
End Namespace
