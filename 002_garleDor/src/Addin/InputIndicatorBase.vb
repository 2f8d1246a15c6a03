' Holds the input settings shared by indicator add-ins: the bar interval and time span of the
' requested quotes, chart date bounds, an optional extra quote request, and pen helpers for
' drawing. The form attributes decide what a settings form shows and which values optimization may
' vary. The date bounds and the extra request stay hidden from the form and are denied to
' optimization.
Imports GS
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports garleDor.Attributes
Imports garleDor.Data
Imports System.Windows.Media
Imports garleDor.Interfaces

Namespace Addin
<Serializable()> _
   <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
   <System.Runtime.InteropServices.ComVisible(True)> _
   Public Class InputIndicatorBase
    Inherits InputBase
    Implements IInputInterval, IInputTimeSpan

    <ReservedHiddenUntilShown()> _
   <Display(Name:="Variable Name", Description:="Specifies a variable name that is used in a mathematical formula. If this value is omitted the formula will not execute properly.", Order:=0)> _
    <Browsable(False)>
    Public Property _Formula_Variable As String
    ''' <summary>
    ''' Defaults to five-minute bars when no other value is loaded.
    ''' </summary>
    <FormSeparator("Common")> _
   Overridable Property Interval As HistQuoteDataBaseRequest.EnumBarInterval = HistQuoteDataBaseRequest.EnumBarInterval._5_Minute Implements IInputInterval.Interval

    <HidesAtChartConfiguration()> _
   <OptimizationDenied()> _
   Overridable Property Time_Span As HistQuoteDataBaseRequest.EnumBarTimeSpan Implements IInputTimeSpan.Time_Span

    Enum EnumChartSpecialRequest
        NoneSet
        SelectedDates
        SelectedDates_Avoid_Weekend
    End Enum

    <HideFormMember()> _
   <Browsable(False)> _
   <OptimizationDenied()> _
   Property Chart_DateStart As DateTime
    <HideFormMember()> _
   <Browsable(False)> _
   <OptimizationDenied()> _
   Property Chart_DateEnd As DateTime

    <OptimizationDenied()> _
   <HideFormMember()> _
   <Browsable(False)> _
   <System.ComponentModel.DataAnnotations.Display(Description:="When specified, this interface indicates that the request made by the addin provider is safe and all request data is used safely and not altered which could affect trading data.")> _
   Public AdditionalChartRequestInstructions As HistoricalQuoteDataRequest

    ''' <summary>
    ''' Builds a blue pen one unit thick by delegating to GetPen.
    ''' </summary>
    Function GetDefaultPen() As System.Windows.Media.Pen
        Return GetPen(Colors.Blue, 1)
    End Function
    ''' <summary>
    ''' Creates a new brush and a new pen on every call, so a caller that changes the returned pen
    ''' does not affect pens handed out earlier.
    ''' </summary>
    Function GetPen(C As System.Windows.Media.Color, thickness As Integer) As System.Windows.Media.Pen
        Return New Pen(New SolidColorBrush(C), thickness)
    End Function

    ''' <summary>
    ''' The base answer is always False; only a subclass override can report True.
    ''' </summary>
    <System.ComponentModel.DataAnnotations.Display(Description:="When specified, this interface indicates that the request made by the addin provider is safe and all request data is used safely and not altered which could affect trading data.")> _
    Public Overridable Function IsSafeRequest() As Boolean
        Return False
    End Function
End Class
End Namespace
