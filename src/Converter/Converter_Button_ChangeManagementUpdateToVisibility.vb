' Multi-binding converter that adds up all bound values as integers and shows the button when the
' sum is not zero. The converter does not limit how many values there are. An empty list sums to 0
' and stays Collapsed, and a value that cannot be cast ends the loop and returns Collapsed.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_Button_ChangeManagementUpdateToVisibility : Implements IMultiValueConverter

		Public Function Convert(ByVal values() As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert

			Dim ret As Object = Visibility.Collapsed

			Try

				Dim resSum As Integer = 0

				Try

					For Each val As Object In values
						' Integer overflow checks are on by default, so a sum past
						' Integer.MaxValue throws. The inner Catch then returns Collapsed.
						resSum += CType(val, Integer)
					Next

				Catch ex As Exception
					Return ret
				End Try

				' A non-zero Integer counts as True, so the sum's sign does not matter: values 2
				' and -2 sum to 0 and give Collapsed, while -1 alone gives Visible.
				If resSum Then ret = Visibility.Visible

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_Button_ChangeManagementUpdateToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return ret

		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetTypes() As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
			' One-way: returns Nothing for the sources.
			Return Nothing
		End Function

	End Class
End Namespace
