' Wraps a bound WPF Color in a new SolidColorBrush for Brush properties. A value that cannot be
' cast to Color is reported through GenericExeptionMessage, and the binding then gets Nothing.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media

Namespace Converter
	''' <summary>
	''' This attribute only records the source and target types for designers and tools; it is not
	''' checked at run time.
	''' </summary>
	<ValueConversion(GetType(System.Windows.Media.Color), GetType(System.Windows.Media.SolidColorBrush))>
	Public Class Converter_ColorToSolidColorBrush : Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

			Dim ret As Object = Nothing

			Try
				' Creates a new brush on every conversion, so brushes are not shared between
				' bindings.
				ret = New SolidColorBrush(CType(value, Color))
			Catch ex As Exception
				GenericExeptionMessage(ex, "ColorBrushConverter_Convert")
			End Try

			Return ret

		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			' One-way; a brush is never turned back into a Color.
			Return Nothing
		End Function
	End Class
End Namespace
