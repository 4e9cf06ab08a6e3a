Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	''' <summary>
	''' Needs a count of two or more, so 0 and 1 collapse. CInt rounds half to even: 1.5 becomes 2
	''' and shows. Nothing converts to 0.
	''' </summary>
	Public Class Converter_CounterMappedFeaturesToVisibility : Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

			' Collapsed stays in place for counts of 1 or less and for any value CInt cannot
			' convert.
			Dim ret As Object = Visibility.Collapsed

			Try

				' CInt throws on a non-numeric string or an unconvertible object, and on numbers
				' beyond the Int32 range; either case lands in the Catch and leaves Collapsed.
				Select Case CInt(value)
					' For example, 2.4 becomes 2 and shows, 1.4 becomes 1 and collapses, and
					' negative counts collapse.
					Case Is > 1
						ret = Visibility.Visible
					Case Else
				End Select

			Catch ex As Exception
				' The dialog appears each time a conversion fails, so a repeatedly updated binding
				' with a bad value raises it again on every update.
				MessageBox.Show(ex.Message, "Converter_CounterMappedFeaturesToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return ret

		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			' As with the other converters here, the exception is returned as the value, not
			' thrown.
			Dim t As Object = New NotImplementedException("Converter_CounterMappedFeaturesToVisibility - ConvertBack()")
			Return t
		End Function

	End Class
End Namespace
