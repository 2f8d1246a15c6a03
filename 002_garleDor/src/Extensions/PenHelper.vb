' Converts WPF pens to and from a compact "colour,thickness" string that keeps only a solid colour
' and a thickness. Serialize and FromSerialize are an inverse pair: both use the same comma format
' and invariant-culture numbers.
Imports System.Windows.Media

Namespace Extensions
Friend Module PenHelper

#Region " FUNCTIONS "
    ''' <summary>
    ''' Produces "colour,thickness", e.g. "#FF000000,1.5", the thickness in the invariant culture.
    ''' Non-solid brushes save as black, and any exception returns Nothing.
    ''' </summary>
    Function Serialize(ByVal p As Pen) As String
        Try
            Dim b As Brush = p.Brush
            Dim c As Color = Colors.Black
            If TypeOf b Is SolidColorBrush Then c = DirectCast(b, SolidColorBrush).Color
            Return c.ToString & "," & p.Thickness.ToString(Globalization.CultureInfo.InvariantCulture)
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Parses the text Serialize writes. Null or empty text, a missing comma, or a bad colour or
    ''' number falls back to a black pen of thickness 1. A null conversion result yields an all-zero
    ''' Color.
    ''' </summary>
    Function FromSerialize(ByVal p As Pen, ByVal s As String) As Pen
        Try
            If s <> Nothing Then
                Dim r As Object = ColorConverter.ConvertFromString(s.Split(","c)(0))
                Return New Pen(New SolidColorBrush(If(r Is Nothing, New Color(), CType(r, Color))), Double.Parse(s.Split(","c)(1), Globalization.CultureInfo.InvariantCulture))
            End If
        Catch
        End Try
        Return New Pen(New SolidColorBrush(Colors.Black), 1.0)
    End Function

#End Region

End Module
End Namespace
