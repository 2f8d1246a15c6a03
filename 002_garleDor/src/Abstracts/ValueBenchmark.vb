' Holds one benchmark rule that tests an input value against one or two limits with a chosen
' operator, raising change notifications so a bound view stays current. Value1 and Value2 pass
' through Constrain with the current upper and lower range on every set, the operator decides
' whether the second limit is shown, and Result feeds the input, operator and both limits to
' CompareValues.
Imports System
Imports System.ComponentModel
Imports System.ServiceModel
Imports System.Runtime.InteropServices


Namespace Abstracts

    <ClassInterface(ClassInterfaceType.AutoDual)>
    <ComVisible(True)>
    <Serializable()>
    Public Class ValueBenchmark
        Inherits BaseAbstract


        ''' <summary>
        ''' Raises the notifications for the range text properties so a view reads them once built.
        ''' </summary>
        Sub New()
            Me.UpdateRangeExpresions()
        End Sub
        Private _Enabled As Boolean = True
        Public Property Enabled As Boolean
            Get
                Return _Enabled
            End Get
            Set(value As Boolean)
                _Enabled = value
                NotifyChange("Enabled")
            End Set
        End Property
        ''' <summary>
        ''' Plain fields, so changing a range raises no notification and leaves stored limits as
        ''' they were; call UpdateRangeExpresions afterwards to refresh the text.
        ''' </summary>
        Public UpperRange As Decimal = 1
        Public LowerRange As Decimal = 0
        Private _Weight As Decimal = 1
        Public Property Weight As Decimal
            Get
                Return _Weight
            End Get
            Set(value As Decimal)
                _Weight = value
                NotifyChange("Weight")
            End Set
        End Property

        Public InputValue As Decimal
        Private _Operator As CommonShared.EnumOperatorTypes
        Private _Value1 As Decimal
        Private _Value2 As Decimal

        ''' <summary>
        ''' Min and Max make the text read low to high even if the ends are swapped: UpperRange 0
        ''' and LowerRange 5 give "Range from 0 to 5."
        ''' </summary>
        Private ReadOnly Property ValueRangeExpression As String

            Get
                Return $"Range from {Math.Min(UpperRange, LowerRange)} to {Math.Max(UpperRange, LowerRange)}."

            End Get
        End Property
        Public ReadOnly Property Value1RangeExpression As String
            Get
                Return $"Value 1 : {ValueRangeExpression}  "
            End Get
        End Property
        Public ReadOnly Property Value2RangeExpression As String
            Get
                Return $"Value 2 : {ValueRangeExpression} "
            End Get
        End Property


        ''' <summary>
        ''' Also notifies ShowValue2, since its getter depends on the operator.
        ''' </summary>
        Public Property [Operator] As CommonShared.EnumOperatorTypes
            Get
                Return _Operator
            End Get
            Set(value As CommonShared.EnumOperatorTypes)
                _Operator = value
                NotifyChange("Operator")
                NotifyChange("ShowValue2")
            End Set
        End Property

        Public Property Value1() As Decimal
            Get
                Return _Value1
            End Get
            Set(value As Decimal)
                value = Constrain(value, UpperRange, LowerRange)
                _Value1 = value
                NotifyChange("Value1")
            End Set
        End Property
        Public Property Value2() As Decimal
            Get
                Return _Value2
            End Get
            Set(value As Decimal)
                value = Constrain(value, UpperRange, LowerRange)
                _Value2 = value
                NotifyChange("Value2")
            End Set
        End Property

        Public Sub UpdateRangeExpresions()

            MyBase.NotifyChange("Value1RangeExpression")
            MyBase.NotifyChange("Value2RangeExpression")


        End Sub
        Public Property ShowValue2 As Windows.Visibility
            Get

                If RequiresSecondValue(Me.Operator) Then
                    Return Windows.Visibility.Visible
                Else
                    Return Windows.Visibility.Hidden
                End If
            End Get
            Set(value As Windows.Visibility)
                _ShowValue2 = value
                NotifyChange("ShowValue2")
            End Set
        End Property
        Dim _ShowValue2 As Windows.Visibility
        ''' <summary>
        ''' InputValue is a plain field and must be set before this is called; subclasses may
        ''' override the test.
        ''' </summary>
        Public Overridable Function Result() As Boolean
            Return CompareValues(InputValue, Me.Operator, Value1, Value2)
        End Function
        ''' <summary>
        ''' Returns the XML produced by Save as text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Save.ToString
        End Function
    End Class
End Namespace
