' Picks a brush from a Boolean-like value: True gives Tomato, and False or null gives LightGray.
' Conversion failures show a warning dialog and keep LightGray. There is no reverse conversion.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media

Namespace Converter

	Public Class Converter_IsChangeNoticed_Tomato_Lightgray
		Implements System.Windows.Data.IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
			' LightGray is the fallback for false, null and failed conversions.
			Dim BackgroundColorValue As Object = Brushes.LightGray
			Try
				' For example, 0 gives LightGray, -1 gives Tomato, and "True" gives Tomato.
				If CBool(value) Then
					BackgroundColorValue = Brushes.Tomato
				End If

			Catch ex As Exception
				' Text that cannot be read as a Boolean, such as "abc", throws
				' InvalidCastException and lands here.
				MessageBox.Show(ex.Message, "Converter_IsChangeNoticedToBackgroundColor - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return BackgroundColorValue
		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			Dim BackValue As Object = New NotImplementedException("Converter_IsChangeNoticedToBackgroundColor - ConvertBack()")

			Return BackValue
		End Function
	End Class
End Namespace
