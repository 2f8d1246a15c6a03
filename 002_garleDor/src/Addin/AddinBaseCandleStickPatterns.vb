Imports System.Runtime.InteropServices
Imports System.Windows.Media

Namespace Addin
''' <summary>
''' Base for a newly designed type of Add-In:
''' CSPA: Candle Stick Pattern Addins
''' Canle Stick Pattern Addins denote special types of  Technical Studies, which base entirely on Candle Sticks.
''' They do not have a flexible input configuration for the primary input parameter - the data series of the original calculation instrument.
''' Instead they by definition reference to the Candle Sticks of the original calculation instruments chart
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public MustInherit Class CandleStickPatternBase
    Inherits AddinBase
    Implements ICandleStickPatternAddin


    ''' <summary>
    ''' Called to get the values of the Technical Study
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetData(ByVal e As CandleStickPatternInput) As CandleStickPatternOutput Implements ICandleStickPatternAddin.GetData
        ' Default returns an empty output, so a pattern that does not override this reports no
        ' matches.
        Return New CandleStickPatternOutput
    End Function
End Class
''' <summary>
''' The output of a run of Technical Study
''' ''' </summary>
''' <remarks></remarks>
<Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public NotInheritable Class CandleStickPatternOutput
    Inherits OutputTechnicalBase

    Public Sub New()
    End Sub

    Public Sub New(ByVal Title As String)
        Me.Title = Title
    End Sub

    Property Title As String
    ''' <summary>
    ''' Purple is used unless the pattern sets its own flag colour.
    ''' </summary>
    Property Flag_Color As Color = Colors.Purple ', so to enable more color options instead of just caution yellow
    Property Data As New List(Of CandleStickPatternOutputItem)
    ''' <summary>
    ''' Returns Nothing when Data is empty, rather than throwing.
    ''' </summary>
    Public Function GetLastItem() As CandleStickPatternOutputItem
        Return Me.Data.LastOrDefault
    End Function
    ''' <summary>
    ''' True as soon as one pattern item has been added.
    ''' </summary>
    Public Overrides Function HasData() As Boolean
        Return (Me.Data.Count > 0)
    End Function

End Class

<Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public NotInheritable Class CandleStickPatternOutputItem
    Inherits Abstracts.BaseAbstract
    Public Sub New()
    End Sub
    Public Sub New(ByVal e As Data.HistoricalDataPoint)
        ' Uses the bar's Close for both points, so the item marks that single bar.
        Me.LoadPointsFromDecimal(e.Date, e.Close)
    End Sub
    Public Sub New(ByVal e As TechnicalOutputItem)
        Me.LoadPointsFromSingular(e)
    End Sub
    ''' <summary>
    ''' Each item starts with two separate point objects, so the load methods can set their fields
    ''' without a null check.
    ''' </summary>
    Property StartPoint As New TechnicalOutputItem
    Property EndPoint As New TechnicalOutputItem
    ''' <summary>
    ''' Reveals if the two points have the same informations and values
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PointsAreTheSame() As Boolean
        ' Compares date and value only. Two separate point objects at the same bar and price count
        ' as the same.
        Return ((Me.StartPoint.Date = Me.EndPoint.Date) AndAlso (Me.EndPoint.Value = Me.StartPoint.Value))
    End Function
    ''' <summary>
    ''' For convenience measures allows to load StartPoint and EndPoint at once if they are one the same
    ''' </summary>
    ''' <param name="e"> </param>
    ''' <remarks></remarks>
    Public Sub LoadPointsFromSingular(ByVal e As TechnicalOutputItem)
        Me.LoadPointsFromDecimal(e.Date, e.Value)
    End Sub
    ''' <summary>
    ''' For convenience measures allows to load StartPoint and EndPoint at once if they are one the same
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub LoadPointsFromDecimal(ByVal e As DateTime, ByVal value As Decimal)
        ' Both points get the same date and value, so PointsAreTheSame is True afterwards. They
        ' stay separate objects, so a later change to one does not move the other.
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
