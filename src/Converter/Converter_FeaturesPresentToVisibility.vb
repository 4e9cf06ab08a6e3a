' Shows an element only when a count is above zero. Zero, negative counts, null and unconvertible
' values all collapse it. There is no reverse conversion.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_FeaturesPresentToVisibility
		Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
			' Collapsed is the default, so every path except a positive count hides the element.
			Dim FeaturesPresent As Object = Visibility.Collapsed

			Try
				' CInt(Nothing) is 0, so a null count hides the element, while text such as "3"
				' converts and shows it. Values CInt rejects throw, show a warning dialog, and
				' stay Collapsed.
				Dim iTmp As Integer = CInt(value)

				If iTmp > 0 Then
					FeaturesPresent = Visibility.Visible
				End If

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_FeaturesPresentToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return FeaturesPresent
		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			Dim BackValue As Object = New NotImplementedException("Converter_FeaturesPresentToVisibility - ConvertBack()")

			Return BackValue
		End Function
	End Class

End Namespace
