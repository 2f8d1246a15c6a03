Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Xml.Linq
Imports garleDor.Abstracts
Imports garleDor.Abstracts.CommonShared
Imports garleDor.Abstracts.MarketMath

Namespace Data
    ''' <summary>
    ''' A single price bar whose prices are stored as Double, while most measures return Decimal;
    ''' constructors write the fields directly, so no change notification is raised while a bar is
    ''' being built.
    ''' </summary>
    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual), Bindable(True)> Public NotInheritable Class HistoricalDataPoint
        Inherits HistoricalDataPointBase


        ''' <summary>
        ''' Create a datapoint from a list of datapoints
        ''' </summary>
        ''' <param name="l"></param>
        ''' <remarks></remarks>
        Public Sub New(l As List(Of HistoricalDataPoint))
            ' A null or empty list leaves every price and the volume at 0 and the date at its
            ' default.
            If (l Is Nothing OrElse l.Count = 0) Then GoTo RET
            Try
                ' Entries that are Nothing are skipped here; if every entry is Nothing, Min throws
                ' on the empty sequence, the error is swallowed, and Low and High stay 0.
                _Low = (From p In l Where p IsNot Nothing Select p.Low).Min
                _High = (From p In l Where p IsNot Nothing Select p.High).Max
            Catch ex As Exception
            End Try
            Try
                ' Close comes from the last entry and Open from the first, so the list must be in
                ' time order; a Nothing at either end throws, and the field stays 0.
                _Close = l.Last.Close
            Catch : End Try
            Try
                _Open = l.First.Open
            Catch

            End Try
            Try
                ' If the sum overflows a Long, the error is swallowed and Volume stays 0.
                _Volume = Aggregate p In l Where p IsNot Nothing Into Sum(p.Volume)
            Catch

            End Try
            Try
                ' The merged bar takes the date of the first entry, not the last.
                Me.Date = l.First.Date
            Catch

            End Try
RET:
        End Sub
        Public Sub New(d As DateTime, AllValues As Decimal)
            ' All four prices are equal, so the bar has zero range and every percentage test on it
            ' returns False.
            _Open = AllValues : _High = AllValues : _Low = AllValues : _Close = AllValues
            _Volume = 0
            Me.Date = d
        End Sub
        Public Sub New(d As DateTime, AllValues As Decimal, vol As Long)
            _Open = AllValues : _High = AllValues : _Low = AllValues : _Close = AllValues
            _Volume = vol
            Me.Date = d
        End Sub
        Public Sub New(o As Decimal, h As Decimal, l As Decimal, c As Decimal, vol As Long, d As DateTime)
            _Open = o : _High = h : _Low = l : _Close = c
            _Volume = vol
            Me.Date = d
        End Sub
        Public Sub New()

        End Sub
        Public Sub New(e As XElement)
            Me.Load(e)
        End Sub

        Private _Volume As Long
        Public Property Volume As Long
            Get
                Return _Volume
            End Get
            Set(ByVal value As Long)
                _Volume = value
                ' Property setters raise a change notification with the property name; writing the
                ' backing fields directly skips it.
                NotifyChange("Volume")
            End Set
        End Property
        Private _Open As Double
        Public Property [Open]() As Double
            Get
                Return Me._Open
            End Get
            Set(ByVal value As Double)
                Me._Open = value
                Me.NotifyChange("Open")
            End Set
        End Property
        Private _High As Double
        Public Property High As Double
            Get
                Return _High
            End Get
            Set(ByVal value As Double)
                _High = value
                NotifyChange("High")
            End Set
        End Property
        Private _Low As Double
        Public Property Low() As Double
            Get
                Return Me._Low
            End Get
            Set(ByVal value As Double)
                Me._Low = value
                Me.NotifyChange("Low")
            End Set
        End Property
        Private _Close As Double
        Public Property Close As Double
            Get
                Return _Close
            End Get
            Set(ByVal value As Double)
                _Close = value
                NotifyChange("Close")
            End Set
        End Property
        Private _PreviousClose As Double
        Public Property PreviousClose As Double
            Get
                Return _PreviousClose
            End Get
            Set(ByVal value As Double)
                _PreviousClose = value
                NotifyChange("PreviousClose")
            End Set
        End Property


        ''' <summary>
        ''' Save a fast version datapoint with properties as attributes instead of elements
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function Save() As System.Xml.Linq.XElement
            Dim x As XElement = Abstracts.SuperSubBaseAbstract.CreateNewXElement(Me)

            x.Add(New XAttribute("D", ToFastString))
            Return x
        End Function
        Public Overrides Sub Load(e As System.Xml.Linq.XElement)

            ' An element with a "D" attribute uses the compact comma format; any other element is
            ' read by the base class's element-based loader.
            Dim a As XAttribute = e.Attribute("D")
            If a Is Nothing Then
                MyBase.Load(e)
            Else
                FromFastString(a.Value)
            End If
        End Sub
        ''' <summary>
        ''' GEts a datapoint from a fast string
        ''' </summary>
        ''' <param name="S"></param>
        ''' <remarks></remarks>
        Private Sub FromFastString(S As String)
            ' Fields are ordered date, open, high, low, close, volume, matching ToFastString;
            ' splitting on commas assumes the date contains no comma in the current culture. The
            ' numbers are read in the invariant culture they are written in.
            Dim fields() As String = S.Split(",")
            ' Each assignment parses its text and stops at the first failure, keeping the fields
            ' already set; the date is parsed last, so a bad number leaves the date unchanged.
            Try
                _Open = Double.Parse(fields(1), Globalization.CultureInfo.InvariantCulture)
                _High = Double.Parse(fields(2), Globalization.CultureInfo.InvariantCulture)
                _Low = Double.Parse(fields(3), Globalization.CultureInfo.InvariantCulture)
                _Close = Double.Parse(fields(4), Globalization.CultureInfo.InvariantCulture)
                _Volume = Long.Parse(fields(5), Globalization.CultureInfo.InvariantCulture)
                Me.Date = DateTime.Parse(fields(0))
            Catch : End Try

        End Sub
        ''' <summary>
        ''' Turns a datapoint into a fast string
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function ToFastString() As String
            ' The date uses the current culture, so the text must be read back under a culture that
            ' formats it the same way; the numbers use the invariant culture, so a decimal comma
            ' adds no field.
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0},{1},{2},{3},{4},{5}", Me.Date.ToString("G"), _Open, _High, _Low, _Close, _Volume)
        End Function


        Public Function FullSize() As Decimal
            ' Taking the absolute value keeps the range non-negative even if High is below Low.
            Return CDec(Math.Abs(_High - _Low))
        End Function
        Public Function BodySize() As Decimal
            Return CDec(Math.Abs(_Open - _Close))
        End Function
        Public Function IsBullish() As Boolean
            Return _Close > _Open
        End Function
        Public Function IsBearish() As Boolean
            Return _Close < _Open
        End Function
        ''' <summary>
        ''' Get the size of the top tail. 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TopTail As Decimal
            Get

                ' Distance from High to the top of the body. Example: O=10, C=12, H=15, L=9 gives
                ' a top tail of 3, a bottom tail of 1, a body of 2 and a full size of 6.
                Return System.Math.Abs(High - System.Math.Max(_Close, _Open))
            End Get
        End Property
        ''' <summary>
        ''' Get the size of the bottom tail. 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property BottomTail As Decimal
            Get

                Return System.Math.Abs(System.Math.Min(_Close, _Open) - Low)
            End Get
        End Property
        Public Function IsNeutral() As Boolean
            Return _Close = _Open
        End Function
        Function HasBodyPercentage(Percentage As Decimal, c As EnumOperatorTypes) As Boolean
            ' Operators that need two bounds are refused here, and the call returns False.
            If RequiresSecondValue(c) Then Return False
            Return HasBodyPercentage(0, Percentage, c)

        End Function
        ''' <summary>
        ''' Determines if a body is betwen a given PERCENT of the full size
        ''' </summary>
        ''' <param name="LowerRangePercentage">0.5 means 50%,  NOT 50</param>
        ''' <param name="UpperRangePercentage"></param>
        ''' <param name="c"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function HasBodyPercentage(LowerRangePercentage As Decimal, UpperRangePercentage As Decimal, c As EnumOperatorTypes) As Boolean
            Dim full_size As Decimal = FullSize()
            ' A zero-range bar returns False rather than dividing by zero.
            If full_size = 0 Then Return False

            ' The ratio is a fraction of the full size. With the example bar, 2 / 6 is about
            ' 0.333, which is to be compared against 0.3, not 30.
            Return CompareValues(BodySize() / full_size, c, UpperRangePercentage, LowerRangePercentage)

        End Function
        Function HasBottomTailPercentage(Percentage As Decimal, c As EnumOperatorTypes) As Boolean
            ' Operators that need two bounds are refused here, and the call returns False.
            If RequiresSecondValue(c) Then Return False
            Return HasBottomTailPercentage(0, Percentage, c)

        End Function
        ''' <summary>
        ''' Determines if the bottom tail is betwen a given PERCENT of the full size
        ''' </summary>
        ''' <param name="LowerRangePercentage">0.5 means 50%,  NOT 50</param>
        ''' <param name="UpperRangePercentage"></param>
        ''' <param name="c"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function HasBottomTailPercentage(LowerRangePercentage As Decimal, UpperRangePercentage As Decimal, c As EnumOperatorTypes) As Boolean
            Dim full_size As Decimal = FullSize()
            If full_size = 0 Then Return False
            Dim body_size As Decimal = BodySize()

            Return CompareValues(System.Math.Abs(System.Math.Min(_Close, _Open) - _Low) / full_size, c, UpperRangePercentage, LowerRangePercentage)
        End Function
        Function HasTopTailPercentage(Percentage As Decimal, c As EnumOperatorTypes) As Boolean
            If RequiresSecondValue(c) Then Return False
            Return HasTopTailPercentage(Percentage, 0, c)

        End Function
        ''' <summary>
        ''' Determines if the top tail is betwen a given PERCENT of the full size
        ''' </summary>
        ''' <param name="LowerRangePercentage">0.5 means 50%,  NOT 50</param>
        ''' <param name="UpperRangePercentage"></param>
        ''' <param name="c"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function HasTopTailPercentage(LowerRangePercentage As Decimal, UpperRangePercentage As Decimal, c As EnumOperatorTypes) As Boolean
            Dim full_size As Decimal = FullSize()
            If full_size = 0 Then Return False

            Return CompareValues(TopTail / full_size, c, LowerRangePercentage, UpperRangePercentage)

        End Function
        Public Enum EnumCustomPercentagePricePointType
            High_Low = 0
            Body_High_To_Body_Low
        End Enum

        Function GetBarPercentage(t As EnumCustomPercentagePricePointType, percentage As Decimal) As Decimal
            Select Case t
                Case EnumCustomPercentagePricePointType.High_Low
                    ' The percentage is measured from Low. With H=15, L=9 and 0.5 this gives 12; 0
                    ' gives Low and 1 gives High.
                    Return CDec(((_High - _Low) * percentage) + _Low)
                Case EnumCustomPercentagePricePointType.Body_High_To_Body_Low
                    ' The same interpolation is done over the body. With O=10 and C=12, 0.5 gives
                    ' 11.
                    Dim bl As Decimal = GetPricePointValue(EnumPricePointType.Body_Lows)
                    Return ((GetPricePointValue(EnumPricePointType.Body_Highs) - bl) * percentage) + bl
            End Select
        End Function
        Public Enum EnumPricePointType
            Lows
            Highs
            Closes
            Opens
            High_Low_Average
            High_Low_Open_Close_Average
            Open_Close_Average
            Body_Lows
            Body_Highs
            ''' <summary>
            ''' These members have explicit values, so they stay fixed while the implicit members
            ''' keep 0 to 8; reordering the implicit members renumbers them.
            ''' </summary>
            Body_Mid_Point = 14
            Use_High_When_Above_Mid__Else_Use_Mid = 10
            Use_Low_When_Below_Mid__Else_Use_Mid = 11
            Use_High_When_Above_Mid__Else_Use_Low = 12
            Use_High_When_Below_Mid__Else_Use_Low = 13

        End Enum
        Public Enum EnumHistoricalDatapointFields
            [Date]
            Close
            Open
            High
            Low
            Volume
        End Enum
        ''' <summary>
        ''' Get a dataposint value
        ''' </summary>
        ''' <param name="e"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function GetPricePointValue(e As EnumPricePointType) As Decimal
            Try
                Select Case e
                    Case EnumPricePointType.High_Low_Average
                        ' With positive prices the absolute value has no effect. With H=15 and L=9
                        ' the average is 12.
                        Return CDec(Math.Abs(_High + _Low) / 2)
                    Case EnumPricePointType.Open_Close_Average
                        Return CDec(Math.Abs(_Open + _Close) / 2)
                    Case EnumPricePointType.High_Low_Open_Close_Average
                        Return CDec(Math.Abs(_High + _Low + _Open + _Close) / 4)
                    Case EnumPricePointType.Closes
                        Return _Close
                    Case EnumPricePointType.Highs
                        Return _High
                    Case EnumPricePointType.Lows
                        Return _Low
                    Case EnumPricePointType.Opens
                        Return _Open
                    Case EnumPricePointType.Body_Lows
                        Return CDec(Math.Min(_Open, _Close))
                    Case EnumPricePointType.Body_Highs
                        Return CDec(Math.Max(_Open, _Close))
                    Case EnumPricePointType.Body_Mid_Point
                        Return (GetPricePointValue(EnumPricePointType.Body_Highs) + GetPricePointValue(EnumPricePointType.Body_Lows)) / 2
                    Case EnumPricePointType.Use_High_When_Above_Mid__Else_Use_Mid
                        Dim m As Decimal = GetPricePointValue(EnumPricePointType.High_Low_Average)
                        ' Close is compared with the High/Low midpoint. With H=15 and L=9 the
                        ' midpoint is 12, so C=12 is not above it and the midpoint itself is
                        ' returned.
                        Return CDec(If(_Close > m, _High, m))
                    Case EnumPricePointType.Use_Low_When_Below_Mid__Else_Use_Mid
                        Dim m As Decimal = GetPricePointValue(EnumPricePointType.High_Low_Average)
                        Return CDec(If(_Close < m, _Low, m))
                    Case EnumPricePointType.Use_High_When_Above_Mid__Else_Use_Low
                        Dim m As Decimal = GetPricePointValue(EnumPricePointType.High_Low_Average)
                        Return CDec(If(_Close > m, _High, _Low))
                    Case EnumPricePointType.Use_High_When_Below_Mid__Else_Use_Low
                        Dim m As Decimal = GetPricePointValue(EnumPricePointType.High_Low_Average)
                        Return CDec(If(_Close < m, _High, _Low))
                End Select

            Catch ex As Exception
                ' Nothing becomes 0 for Decimal, so a failure cannot be told apart from a zero
                ' price; members not handled above also return 0.
                Return Nothing
            End Try

        End Function
        ''' <summary>
        ''' AddVolume's the volume
        ''' </summary>
        ''' <param name="v"></param>
        ''' <remarks></remarks>
        Friend Sub AddVolume(v As Long)
            Try
                ' VB checks Long addition for overflow; if it overflows, the error is swallowed
                ' and the volume stays unchanged.
                _Volume += v
            Catch
            End Try

        End Sub


        Function Coord() As CorrdPoint
            Return Coord(EnumPricePointType.Closes)
        End Function
        Function Coord(e As EnumPricePointType) As CorrdPoint
            ' X is the date mapped through DateToValue, and Y is the chosen price.
            Return New CorrdPoint(Abstracts.MarketMath.DateToValue(Me.Date), GetPricePointValue(e))
        End Function
        Function Coord(e As EnumPricePointType, t As EnumTickConversionFactor) As CorrdPoint
            Return New CorrdPoint(Abstracts.MarketMath.DateToValue(Me.Date, t), GetPricePointValue(e))
        End Function
        Public Enum EnumOHLCRange
            Body
            Full_Range
        End Enum
        Public Enum EnumTrueRangeType
            CH_Minus_PL 'Current High - Previous Low
            CC_Minus_PC 'Dot True Wave Type                            'Current Close - Previous Close
            CL_Minus_PC 'Current Low - Previous Close
            CL_Minus_CH 'Current Low - Current High
            PL_Minus_PH 'Previous Low - Previous High
            Current_Body_Size 'Go by the absolute value of the current close - current open
            Current_Fullsize
            Previous_Fullsize
            Previous_Body_Size
        End Enum
        ''' <summary>
        ''' p must not be Nothing for the members that read the previous bar.
        ''' </summary>
        Function GetTrueRange(p As HistoricalDataPoint, e As EnumTrueRangeType) As Decimal
            Dim a As Decimal
            Select Case e
                Case EnumTrueRangeType.CH_Minus_PL 'Current High - Previous Low
                    a = _High - p.Low
                Case EnumTrueRangeType.CC_Minus_PC 'Dot True Wave Type                            'Current Close - Previous Close
                    a = _Close - p.Close
                Case EnumTrueRangeType.CL_Minus_PC 'Current Low - Previous Close
                    a = _Low - p.Close
                Case EnumTrueRangeType.CL_Minus_CH 'Current Low - Current High
                    a = _Low - _High
                Case EnumTrueRangeType.PL_Minus_PH 'Previous Low - Previous High
                    a = p.Low - p.High
                Case EnumTrueRangeType.Current_Body_Size 'Go by the absolute value of the current close - current open
                    a = BodySize()
                Case EnumTrueRangeType.Current_Fullsize
                    a = FullSize()
                Case EnumTrueRangeType.Previous_Fullsize
                    a = p.FullSize()
                Case EnumTrueRangeType.Previous_Body_Size
                    a = p.BodySize()
            End Select
            ' The sign is dropped, so the result is never negative.
            Return Math.Abs(a)
        End Function


        Function GetMomentum(v As EnumOHLCRange) As Decimal
            Select Case v
                Case EnumOHLCRange.Body
                    Return Math.Abs(_Close - _Open)
                Case EnumOHLCRange.Full_Range
                    ' Unlike FullSize, this difference is not made absolute.
                    Return _High - _Low
            End Select
        End Function
        Function Contains(e As Decimal, v As EnumOHLCRange) As Boolean
            Select Case v
                Case EnumOHLCRange.Body
                    ' Both comparisons are strict, so a price equal to a body edge, High or Low is
                    ' not contained.
                    Return Math.Max(_Open, _Close) > e AndAlso e > Math.Min(_Open, _Close)
                Case EnumOHLCRange.Full_Range
                    Return _High > e AndAlso e > _Low
            End Select
        End Function
        ''' <summary>
        ''' Returns a point from a PricePoint. You can specify the type of pricepoint to use in this method
        ''' </summary>
        ''' <param name="e"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function ToPoint(e As EnumPricePointType) As PointF
            ' X is raw DateTime ticks, not the DateToValue mapping that Coord uses.
            Return New PointF(Me.Date.Ticks, GetPricePointValue(e))
        End Function
    End Class
End Namespace
