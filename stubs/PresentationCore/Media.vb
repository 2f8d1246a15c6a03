' Stand-in for WPF's PresentationCore under Mono, which has no WPF: only the colour, brush and pen
' types (and the type names) that the library's non-UI code touches, so that saving, loading and
' the market objects run here. Nothing is drawn.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection

Namespace System.Windows

    Public Enum Visibility
        Visible = 0
        Hidden = 1
        Collapsed = 2
    End Enum

End Namespace

Namespace System.Windows.Media

    ''' <summary>
    ''' An sRGB colour with alpha; its text is "#AARRGGBB".
    ''' </summary>
    <Serializable>
    Public Structure Color
        Public Property A As Byte
        Public Property R As Byte
        Public Property G As Byte
        Public Property B As Byte

        Public Shared Function FromArgb(a As Byte, r As Byte, g As Byte, b As Byte) As Color
            Return New Color With {.A = a, .R = r, .G = g, .B = b}
        End Function

        Public Shared Operator =(x As Color, y As Color) As Boolean
            Return x.A = y.A AndAlso x.R = y.R AndAlso x.G = y.G AndAlso x.B = y.B
        End Operator

        Public Shared Operator <>(x As Color, y As Color) As Boolean
            Return Not x = y
        End Operator

        Public Overrides Function Equals(o As Object) As Boolean
            Return TypeOf o Is Color AndAlso Me = DirectCast(o, Color)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return (CInt(A) << 24) Or (CInt(R) << 16) Or (CInt(G) << 8) Or B
        End Function

        Public Overrides Function ToString() As String
            Return String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", A, R, G, B)
        End Function
    End Structure

    ''' <summary>
    ''' Only ten of WPF's named colours are here, with WPF's values; any other name, such as Orange,
    ''' makes ColorConverter throw FormatException where WPF returns the colour.
    ''' </summary>
    Public NotInheritable Class Colors
        Public Shared ReadOnly Property Black As Color = Color.FromArgb(255, 0, 0, 0)
        Public Shared ReadOnly Property Blue As Color = Color.FromArgb(255, 0, 0, 255)
        Public Shared ReadOnly Property Gray As Color = Color.FromArgb(255, 128, 128, 128)
        Public Shared ReadOnly Property Green As Color = Color.FromArgb(255, 0, 128, 0)
        Public Shared ReadOnly Property LightGray As Color = Color.FromArgb(255, 211, 211, 211)
        Public Shared ReadOnly Property Olive As Color = Color.FromArgb(255, 128, 128, 0)
        Public Shared ReadOnly Property Purple As Color = Color.FromArgb(255, 128, 0, 128)
        Public Shared ReadOnly Property Red As Color = Color.FromArgb(255, 255, 0, 0)
        Public Shared ReadOnly Property White As Color = Color.FromArgb(255, 255, 255, 255)
        Public Shared ReadOnly Property Yellow As Color = Color.FromArgb(255, 255, 255, 0)
    End Class

    ''' <summary>
    ''' Reads "#AARRGGBB", "#RRGGBB" or a name of Colors; writes a colour's own text.
    ''' </summary>
    Public Class ColorConverter
        Inherits TypeConverter

        ''' <summary>
        ''' Unlike WPF, the short forms #RGB and #ARGB and the sc# form throw FormatException here,
        ''' and the instance ConvertFrom is not overridden, so the base TypeConverter refuses
        ''' strings.
        ''' </summary>
        Public Shared Function ConvertFromString(value As String) As Object
            If value Is Nothing Then Return Nothing
            Dim s = value.Trim
            If s.StartsWith("#") Then
                Dim n = UInteger.Parse(s.Substring(1), NumberStyles.HexNumber, CultureInfo.InvariantCulture)
                If s.Length = 7 Then n = n Or &HFF000000UI
                If s.Length <> 7 AndAlso s.Length <> 9 Then Throw New FormatException(value)
                Return Color.FromArgb(CByte(n >> 24), CByte((n >> 16) And 255), CByte((n >> 8) And 255), CByte(n And 255))
            End If
            Dim p = GetType(Colors).GetProperty(s, BindingFlags.Public Or BindingFlags.Static Or BindingFlags.IgnoreCase)
            If p Is Nothing Then Throw New FormatException(value)
            Return p.GetValue(Nothing, Nothing)
        End Function
    End Class

    <Serializable>
    Public MustInherit Class Brush
    End Class

    <Serializable>
    Public NotInheritable Class SolidColorBrush
        Inherits Brush

        Public Sub New()
        End Sub

        Public Sub New(c As Color)
            Color = c
        End Sub

        Public Property Color As Color
    End Class

    <Serializable>
    Public NotInheritable Class Pen
        Public Sub New()
        End Sub

        Public Sub New(b As Brush, t As Double)
            Brush = b
            Thickness = t
        End Sub

        Public Property Brush As Brush
        Public Property Thickness As Double
    End Class

    Public MustInherit Class ImageSource
    End Class

    ''' <summary>
    ''' Empty here, so conversion from a string falls to TypeConverter and throws
    ''' NotSupportedException, where WPF builds an image.
    ''' </summary>
    Public Class ImageSourceConverter
        Inherits TypeConverter
    End Class

End Namespace
