' Shared helpers and enums for comparing values with operator enums, clamping numbers, converting
' time units to minutes, matching dates at different granularities, building XML, freezing WPF
' brushes and pens, and reading prices or times from an OrderList. Every method is Shared and no
' field holds state. CompareValues takes Object arguments and uses VB late-bound operators, so the
' runtime types decide how values compare. Callers should use RequiresSecondValue to decide
' whether to call the four-argument CompareValues, because the three-argument form passes Min as
' Nothing. The loop helpers swallow each exception, so one failing item or callback only skips
' that item.
Imports System.Threading.Tasks
Imports System.Windows.Media

Namespace Abstracts

Public Class CommonShared

    ''' <summary>
    ''' The space after the colon is part of the custom format, so formatted text starts with a
    ''' space.
    ''' </summary>
    Public Const DateTimeFormatToMilliseconds As String = "{0: MM/dd/yyyy hh:mm:ss.fff tt}"
    ''' <summary>
    ''' Always shows two decimals and at most five: 1.5 gives "1.50", 1.234567 gives "1.23457".
    ''' </summary>
    Public Const ODOOHHH_NumberStringFormat As String = "{0:0.00###}"

    Public Enum EnumBooleanOperatorTypes
        [And] = 0
        [Or] = 1
        [Not] = 2
        And_Also = 3
        Or_Else = 4
        First_Task = 10
        Last_Task_If_Any_Passed = 30
        Last_Task_If_All_Passed = 40
        Last_Task = 1000
    End Enum

    Public Enum EnumOperatorTypes
        Greater_Than = 0                '0
        Greater_Than_or_Equal = 1       '1
        Less_Than = 2                   '2
        Less_Than_or_Equal = 3          '3
        Equals = 4                      '4
        Not_Equals = 5                  ' 5
        Between = 6                     '6
        ''' <summary>
        ''' Between_Including is declared before Not_Between but has the higher number, 8 against 7.
        ''' </summary>
        Between_Including = 8           '8
        Not_Between = 7                 '7
        Neither = 20
        Either = 21
    End Enum

    Public Enum EnumOperatorTypes_One_Operator
        Greater_Than = 0                '0
        Greater_Than_or_Equal = 1       '1
        Less_Than = 2                   '2
        Less_Than_or_Equal = 3          '3
        Equals = 4                      '4
        Not_Equals = 5                  ' 5
    End Enum

    Public Enum EnumTimeUnits
        Minutes = 0                          '0
        Seconds = 1                         '1
        Hours = 2                        '2
        Days = 3
    End Enum

    ''' <summary>
    ''' Clamps to the range 0 to 1: 1.3 gives 1 and -0.2 gives 0.
    ''' </summary>
    Public Shared Function Constrain(ByVal value As Decimal) As Decimal

        Return Constrain(value, 1, 0)

    End Function

    ''' <summary>
    ''' The order of the bounds does not matter because Max and Min are taken of the pair.
    ''' Constrain(5, 10, 20) gives 10, and Constrain(5, 20, 10) gives 10 too.
    ''' </summary>
    Public Shared Function Constrain(ByVal value As Decimal, ByVal upperRange As Decimal, ByVal lowerRange As Decimal) As Decimal

        If value > Math.Max(upperRange, lowerRange) Then Return Math.Max(upperRange, lowerRange)
        If value < Math.Min(upperRange, lowerRange) Then Return Math.Min(upperRange, lowerRange)
        Return value

    End Function

    ''' <summary>
    ''' 2 Hours gives 120, 90 Seconds gives 1.5, and any unlisted unit returns Value unchanged.
    ''' </summary>
    Public Shared Function ToMinutes(ByVal e As EnumTimeUnits, ByVal Value As Decimal) As Decimal

        Select Case e
            Case EnumTimeUnits.Days
                Return Value * 24 * 60
            Case EnumTimeUnits.Hours
                Return Value * 60
            Case EnumTimeUnits.Minutes
                Return Value
            Case EnumTimeUnits.Seconds
                Return Value / 60
            Case Else
                Return Value
        End Select


    End Function

    ''' <summary>
    ''' The document has a version 1.0, utf-8, standalone declaration and no root element.
    ''' </summary>
    Public Shared Function CreateNewXDocument() As System.Xml.Linq.XDocument
        Return New System.Xml.Linq.XDocument(New System.Xml.Linq.XDeclaration("1.0", "utf-8", "yes"))
    End Function

    ''' <summary>
    ''' Returns the module file name of the assembly that defines the runtime type of e.
    ''' </summary>
    Public Shared Function GetAssemblyRefDLLName(ByVal e As Object) As String
        Return e.GetType.Assembly.ManifestModule.Name
    End Function

    Public Shared Function GetAssemblyRefTypeName(ByVal e As Object) As String
        Return e.GetType.FullName
    End Function

    ''' <summary>
    ''' Looks only at direct children whose name, without a namespace, equals Key, and returns False
    ''' when e is Nothing.
    ''' </summary>
    Public Shared Function KeyExist(ByVal e As System.Xml.Linq.XElement, ByVal Key As String) As Boolean
        Return e IsNot Nothing AndAlso e.Element(Key) IsNot Nothing
    End Function

    Public Enum EnumQuotePriceType As Int32
        Last_Price = 0
        ''' <summary>
        ''' Implicit values follow on from 0, so Bid is 1 and Ask is 2.
        ''' </summary>
        Bid
        Ask
        Mid                                        '3
        Mid_If_Last_is_Outside_Spread   '4
    End Enum

    Public Enum EnumOrderPriceType As Int32
        Limit_Price = 0
        Stop_Price
    End Enum

    Public Enum EnumOrderTimeSelector As Int32
        PlacedTime = 0
        ExecutedTime
    End Enum

    ''' <summary>
    ''' True exactly for the operators whose CompareValues branch also reads Min.
    ''' </summary>
    Public Shared Function RequiresSecondValue(ByVal t As EnumOperatorTypes) As Boolean
        Return t = EnumOperatorTypes.Between OrElse t = EnumOperatorTypes.Not_Between OrElse t = EnumOperatorTypes.Between_Including OrElse t = EnumOperatorTypes.Neither OrElse t = EnumOperatorTypes.Either
    End Function


    Public Shared Function CompareValues(ByVal InputValue As Object, ByVal t As EnumOperatorTypes, ByVal Value As Object) As Boolean
        Return CompareValues(InputValue, t, Value, Nothing)
    End Function

    Public Shared Function IsSameDateTime(ByVal d1 As Date, ByVal d2 As Date) As Boolean
        ' Compares culture-formatted text, so fractions of a second are ignored: 10:00:00.100 and
        ' 10:00:00.900 on the same day match.
        Return d1.ToShortDateString & "_" & d1.ToLongTimeString = d2.ToShortDateString & "_" & d2.ToLongTimeString
    End Function


    Public Shared Function StringEquals(ByVal a As String, ByVal b As String) As Boolean
        ' VB treats Nothing and "" as equal here, so two empty or null strings match. " abc "
        ' matches "ABC", but " " does not match "" because only the first is non-empty before
        ' trimming.
        Return a = Nothing AndAlso b = Nothing OrElse (a <> Nothing AndAlso b <> Nothing AndAlso String.Equals(a.Trim, b.Trim, StringComparison.InvariantCultureIgnoreCase))
    End Function

    Public Shared Sub ForLoopSafeHelper(Of T)(ByVal l As ICollection, ByVal f As Action(Of T), ByVal LoopBackWard As Boolean)

        Try
            If l Is Nothing Then Exit Sub
            Dim c As Integer = -1
            ' Count is re-read until a read succeeds without throwing.
            While c <= -1
                Try
                    c = l.Count
                Catch

                End Try
            End While
            ' c becomes the last index; an empty collection gives -1 and nothing runs.
            c -= 1
            If c > -1 Then
                ' Going backward keeps lower indexes stable, so the callback can remove the
                ' current item without others being skipped.
                If LoopBackWard Then
                    For i As Integer = c To 0 Step -1
                        Try
                            ' The late-bound indexer and the conversion to T can throw; the item
                            ' is then skipped silently.
                            Dim o As T = l(i)
                            If o IsNot Nothing Then f(o)
                        Catch

                        End Try
                    Next
                Else
                    For i As Integer = 0 To c
                        Try
                            Dim o As T = l(i)
                            If o IsNot Nothing Then f(o)
                        Catch

                        End Try
                    Next

                End If
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Runs f concurrently in no set order, so f must tolerate parallel calls.
    ''' </summary>
    Public Shared Sub ForLoopParallelSafeHelper(Of T)(ByVal l As ICollection, ByVal f As Action(Of T))

        Try

            If l Is Nothing Then Exit Sub

            Dim c As Integer = -1
            While c <= -1
                Try
                    c = l.Count
                Catch

                End Try
            End While

            ' Unlike the sequential helper, c is not decremented because Parallel.For excludes its
            ' upper bound; for an empty collection c is 0 and nothing runs.
            If c > -1 Then
                Parallel.For(0, c, Sub(i)
                                       Try
                                           Dim o As T = l(i)
                                           If o IsNot Nothing Then f(o)
                                       Catch

                                       End Try
                                   End Sub)
            End If
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Between and Not_Between are exclusive of both ends. With numeric input 5, Max 10 and Min 1,
    ''' Between is True.
    ''' </summary>
    Public Shared Function CompareValues(ByVal InputValue As Object, ByVal t As EnumOperatorTypes, ByVal Max As Object, ByVal Min As Object) As Boolean
        Select Case t
            Case EnumOperatorTypes.Equals
                Return InputValue = Max
            Case EnumOperatorTypes.Greater_Than_or_Equal
                Return InputValue >= Max
            Case EnumOperatorTypes.Less_Than_or_Equal
                Return InputValue <= Max
            Case EnumOperatorTypes.Greater_Than
                Return InputValue > Max
            Case EnumOperatorTypes.Less_Than
                Return InputValue < Max
            Case EnumOperatorTypes.Not_Equals
                Return Not InputValue = Max
            Case EnumOperatorTypes.Between

                If IsNumeric(InputValue) Then
                    Return InputValue > Math.Min(Max, Min) AndAlso InputValue < Math.Max(Max, Min)
                Else
                    ' For non-numeric input, Max acts as the lower bound and Min as the upper
                    ' bound, so their order matters.
                    Return InputValue > Max AndAlso InputValue < Min
                End If
            Case EnumOperatorTypes.Between_Including
                ' Adds equality with either bound to the exclusive Between test.
                Return CompareValues(InputValue, EnumOperatorTypes.Between, Max, Min) OrElse InputValue = Max OrElse InputValue = Min

            Case EnumOperatorTypes.Not_Between

                If IsNumeric(InputValue) Then
                    ' For numeric input, True only when the value lies strictly outside the pair
                    ' of bounds in either order.
                    Return InputValue > Math.Max(Max, Min) OrElse InputValue < Math.Min(Max, Min)
                Else
                    Return InputValue < Max OrElse InputValue > Min
                End If
            Case EnumOperatorTypes.Neither
                Return Not InputValue = Max AndAlso Not InputValue = Min
            Case EnumOperatorTypes.Either
                Return InputValue = Max OrElse InputValue = Min
            Case Else
                ' Nothing converts to False for a Boolean return.
                Return Nothing
        End Select
    End Function

    Public Shared Sub Freeze(ByVal o As Brush)
        ' Freezing makes the object unmodifiable and usable from other threads; checking CanFreeze
        ' first prevents Freeze from throwing.
        If o.CanFreeze Then o.Freeze()
    End Sub
    Public Shared Sub Freeze(ByVal o As Pen)
        If o.CanFreeze Then o.Freeze()
    End Sub

    Public Shared Function IsSameHour(ByVal x As Date, ByVal b As Date) As Boolean
        ' Compares only the hour field, so 09:15 on one day matches 09:50 on another.
        Return x.Hour = b.Hour
    End Function
    Public Shared Function IsSameMinute(ByVal x As Date, ByVal b As Date) As Boolean
        Return x.Minute = b.Minute
    End Function
    Public Shared Function IsSameDateHour(ByVal x As Date, ByVal b As Date) As Boolean
        Return x.Date = b.Date AndAlso IsSameHour(x, b)
    End Function
    Public Shared Function IsSameDateHourMinute(ByVal x As Date, ByVal b As Date) As Boolean
        ' Each of these checks builds on the previous one, adding one finer field.
        Return IsSameDateHour(x, b) AndAlso b.Minute = x.Minute
    End Function
    Public Shared Function IsSameDateHourMinuteSecond(ByVal x As Date, ByVal b As Date) As Boolean
        Return IsSameDateHourMinute(x, b) AndAlso x.Second = b.Second
    End Function


    ''' <summary>
    ''' Any other enum value falls through and returns 0.
    ''' </summary>
    Public Shared Function GetPrice(ByVal o As OrderList, ByVal orderPriceType As EnumOrderPriceType) As Decimal
        Select Case orderPriceType
            Case EnumOrderPriceType.Limit_Price
                Return o.limitPrice
            Case EnumOrderPriceType.Stop_Price
                Return o.stopPrice
        End Select
    End Function

    ''' <summary>
    ''' Any other enum value falls through and returns the default Date.
    ''' </summary>
    Public Shared Function GetOrderTime(ByVal o As OrderList, ByVal orderTime As EnumOrderTimeSelector) As Date
        Select Case orderTime
            Case EnumOrderTimeSelector.PlacedTime
                Return o.orderPlacedTime
            Case EnumOrderTimeSelector.ExecutedTime
                Return o.orderExecutedTime
        End Select
    End Function

End Class

End Namespace
