' Places a decimal input within a configurable range and classifies it as a bad, middle or good
' meaning. FinanceModelRange holds the range's two ends, which GetRange turns into -1, 0 or 1, and
' the meanings at the start, middle and end. FinanceModelInput owns one range and hands its Value
' to it.
Imports System


Namespace Abstracts
    Public Class FinanceModelRange
        Enum EnumRangeType
            Range_0_to_Pos_1
            Range_Neg_1_to_Pos_1
            Range_Neg_1_to_0
        End Enum
        Enum EnumRangeLImits
            [Neg_1]
            Zero
            Pos_1
        End Enum
        Enum EnumRangeMeaning
            Bad = 0
            Mid_Value
            Good
        End Enum

        Public Property Range_Starts As EnumRangeLImits = EnumRangeLImits.Zero
        Public Property Range_Ends As EnumRangeLImits = EnumRangeLImits.Pos_1
        Public Property Range_Start_Meaning As EnumRangeMeaning = EnumRangeMeaning.Bad

        Public Property Range_Mid_Meaning As EnumRangeMeaning = EnumRangeMeaning.Mid_Value

        Public Property Range_End_Meaning As EnumRangeMeaning = EnumRangeMeaning.Good

        ''' <summary>
        ''' Relies on the enum's declared order: Neg_1, Zero and Pos_1 are 0, 1 and 2, so
        ''' subtracting one yields -1, 0 and 1.
        ''' </summary>
        Friend Function GetRange(ByVal e As EnumRangeLImits) As Decimal
            Return e - 1
        End Function
        Friend Function GetSentiment(ByVal value As Decimal) As EnumRangeMeaning
            ' When the middle meaning is not Mid_Value, the start and middle meanings fill two of
            ' five slots each, so 0.5 on a 0 to 1 range picks index 2.
            Dim sentiments = New Generic.List(Of EnumRangeMeaning)
            If Range_Mid_Meaning = EnumRangeMeaning.Mid_Value Then
                sentiments.Add(Range_Start_Meaning)
                sentiments.Add(Range_Mid_Meaning)

                sentiments.Add(Range_End_Meaning)
            Else
                sentiments.Add(Range_Start_Meaning)
                sentiments.Add(Range_Start_Meaning)
                sentiments.Add(Range_Mid_Meaning)
                sentiments.Add(Range_Mid_Meaning)
                sentiments.Add(Range_End_Meaning)

            End If
            ' The value's place from the range start to its end picks the item: with the default 0
            ' to 1 range, 0.5 gives index 1 of 3.
            Dim index = Math.Round((value - GetRange(Range_Starts)) / (GetRange(Range_Ends) - GetRange(Range_Starts)) * (sentiments.Count - 1))


            ' The value must lie between the ends or the index leaves the list, and equal ends
            ' divide by zero; Decimal rounding sends halves to even, so 0.125 over five slots
            ' gives 0.5 and index 0.
            Return sentiments(index)

        End Function


    End Class

    Public Class FinanceModelInput
        Sub New()
            MyBase.New()
            Range = New FinanceModelRange
        End Sub

        Public Property Range As FinanceModelRange

        Public Property Value As Decimal

        Public Property Sentiment As FinanceModelRange.EnumRangeMeaning


        ''' <summary>
        ''' Clamps Value into the range, then gives its distance from the end as a fraction of the
        ''' width: for 0 to 1, 0.25 gives 0.75, the end 0 and the start 1.
        ''' </summary>
        Public Function GetFinalValue() As Decimal
            Dim min = Me.Range.GetRange(Range.Range_Starts)
            Dim max = Me.Range.GetRange(Range.Range_Ends)
            Dim setValue = Value

            If setValue < min Then setValue = min
            If setValue > max Then setValue = max
            Return Math.Abs((max - setValue) / (min - max))


        End Function

        Public Sub SetNormalizedValue(ByVal MinVal As Decimal, ByVal MaxVal As Decimal, ByVal InputValue As Decimal)

            ' The maximum is passed before the minimum.
            Me.Value = MarketMath.Normalize(InputValue, MaxVal, MinVal)

        End Sub

        Public Function GetSentiment() As FinanceModelRange.EnumRangeMeaning
            Return Range.GetSentiment(Value)
        End Function
    End Class
End Namespace
