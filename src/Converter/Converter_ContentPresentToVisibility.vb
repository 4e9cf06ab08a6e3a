Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	''' <summary>
	''' Any non-null value is Visible, including an empty string, zero and
	''' DependencyProperty.UnsetValue. Only Nothing collapses.
	''' </summary>
	Public Class Converter_ContentPresentToVisibility : Implements IValueConverter

		''' <summary>
		''' WPF calls this whenever the bound source value changes, but targetType, parameter and
		''' culture are never read, so the result depends only on whether value is Nothing.
		''' </summary>
		Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

			' Starting from Collapsed means any path that skips the assignment below, including an
			' exception, hands Collapsed back to the binding.
			Dim ret As Object = Visibility.Collapsed

			Try

				If value IsNot Nothing Then
					ret = Visibility.Visible
				End If

			Catch ex As Exception
				' The error is shown to the user in a warning dialog rather than rethrown, and the
				' binding still receives Collapsed.
				MessageBox.Show(ex.Message, "Converter_ContentPresentToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return ret

		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			' The exception object is returned as the converted value rather than thrown.
			Dim t As Object = New NotImplementedException("Converter_ContentPresentToVisibility - ConvertBack()")
			Return t
		End Function

	End Class
End Namespace
