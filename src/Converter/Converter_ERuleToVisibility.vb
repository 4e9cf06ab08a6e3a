' Turns a bound value into a visibility: any non-blank text shows the element, while null, empty
' or whitespace-only text collapses it. There is no reverse conversion.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_ERuleToVisibility
		Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
			' Collapsed is the default, so any input that fails the check, or fails to convert to
			' text, stays hidden.
			Dim CurrentVisibility As Object = Visibility.Collapsed

			Try
				' A null value becomes a null string and counts as blank. An object that CStr
				' cannot convert throws, shows the warning dialog, and leaves Collapsed.
				If Not String.IsNullOrWhiteSpace(CStr(value)) Then
					CurrentVisibility = Visibility.Visible
				End If

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_ERuleToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return CurrentVisibility
		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			Dim BackValue As Object = New NotImplementedException("Converter_ERuleToVisibility - ConvertBack()")

			Return BackValue
		End Function
	End Class

End Namespace
