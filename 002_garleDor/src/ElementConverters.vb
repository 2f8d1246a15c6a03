Imports System.Globalization
Imports System.Windows.Data

''' <summary>
''' Converter for element bindings: with the parameter "Fraction: f" it gives the bound number times f.
''' </summary>
Public Class ElementConverters
	Implements IValueConverter

	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		Dim fraction As Double = Double.Parse(CStr(parameter).Split(":"c)(1), CultureInfo.InvariantCulture)
		Return System.Convert.ToDouble(value, CultureInfo.InvariantCulture) * fraction
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotSupportedException()
	End Function

End Class
