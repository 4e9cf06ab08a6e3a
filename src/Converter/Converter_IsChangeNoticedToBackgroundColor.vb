' Picks a background brush from a Boolean-like value: True gives Tomato, and False or null gives
' White. Input that CBool cannot convert shows a warning dialog and falls back to White. There is
' no reverse conversion.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media

Namespace Converter

	Public Class Converter_IsChangeNoticedToBackgroundColor
		Implements System.Windows.Data.IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
			' Brushes members are shared frozen instances, so returning them allocates nothing.
			Dim BackgroundColorValue As Object = Brushes.White
			Try
				' CBool(Nothing) is False. A nonzero number is True, so 1 gives Tomato, and the
				' text "True" also converts.
				If CBool(value) Then
					BackgroundColorValue = Brushes.Tomato
				End If

			Catch ex As Exception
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
