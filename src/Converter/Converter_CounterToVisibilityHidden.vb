' Works the same as Converter_CounterToVisibility, but a zero or negative count gives Hidden
' instead of Collapsed. This keeps the element's layout space so nearby controls do not move when
' it disappears. A value that cannot be converted shows a warning box.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_CounterToVisibilityHidden : Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

			' Hidden, unlike Collapsed, still takes part in layout, which is why it is the default
			' here.
			Dim ret As Object = Visibility.Hidden

			Try

				' Nothing and 0 both stay Hidden; 3 gives Visible.
				Select Case CInt(value)
					Case Is > 0
						ret = Visibility.Visible
					Case Else
				End Select

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_CounterToVisibilityHidden - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return ret

		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			' The binding is one-way, so this value is never used for updates.
			Dim t As Object = New NotImplementedException("Converter_CounterToVisibilityHidden - ConvertBack()")
			Return t
		End Function

	End Class
End Namespace
