' Multi-binding converter that shows a button only when the first two bound values are both true,
' using the same logic as Converter_ButtonAlignmentVisibility. Any later values are ignored. A
' failed cast or a missing value returns Collapsed quietly, while the outer Catch reports other
' errors in a warning box.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_ButtonVisibility_IfFeaturesPresentAndActivePP : Implements IMultiValueConverter

		Public Function Convert(ByVal values() As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert

			Dim ret As Object = Visibility.Collapsed
			Try
				Dim b1, b2 As Boolean
				Try

					' Nothing casts to False, but an unset binding value or a value of another
					' type throws. The inner Catch turns that into Collapsed.
					b1 = CType(values(0), Boolean)
					b2 = CType(values(1), Boolean)

				Catch ex As Exception
					Return ret
				End Try


				' Both must be True: values True and True give Visible, and any False gives
				' Collapsed.
				If b1 Then
					If b2 Then
						ret = Visibility.Visible
					End If
				End If
			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_StandardPartsToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return ret

		End Function

		''' <summary>
		''' Nothing is converted back; the binding is one-way.
		''' </summary>
		Public Function ConvertBack(ByVal value As Object, ByVal targetTypes() As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
			Return Nothing
		End Function

	End Class
End Namespace
