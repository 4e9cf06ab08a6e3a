' Shows an element when a bound count is greater than zero and collapses it otherwise, so a
' collapsed element takes no layout space. A value CInt cannot convert shows a warning box and
' leaves Collapsed.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_CounterToVisibility : Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

			Dim ret As Object = Visibility.Collapsed

			Try

				' CInt rounds the value first: 0.6 becomes 1 and gives Visible, 0.5 becomes 0 and
				' stays Collapsed. Nothing counts as 0.
				Select Case CInt(value)
					Case Is > 0
						ret = Visibility.Visible
					Case Else
				End Select

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_CounterToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return ret

		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			' One-way converter; the exception object is returned as the value, not thrown.
			Dim t As Object = New NotImplementedException("Converter_CounterToVisibility - ConvertBack()")
			Return t
		End Function

	End Class
End Namespace
