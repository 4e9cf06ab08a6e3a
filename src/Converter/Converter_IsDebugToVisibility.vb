' Convert returns Collapsed for every value and parameter. ConvertBack passes ViewModel_AvalonFile
' objects back unchanged and answers everything else with Binding.DoNothing, so the source keeps
' its value.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_IsDebugToVisibility
		Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
			' No statement in Convert reassigns this, so the result is always Collapsed.
			Dim VisibilityValue As Object = Visibility.Collapsed

			Try
				Dim oCommand As String = String.Empty

				' CStr on a parameter it cannot convert throws. The warning dialog appears and the
				' result is still Collapsed.
				If parameter IsNot Nothing Then
					Dim sCommand As String = CStr(parameter)
				End If

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_IsDebugToVisibility - Convert", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return VisibilityValue
		End Function

        Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' Only ViewModel_AvalonFile instances reach the source; any other type leaves it
            ' untouched.
            If TypeOf (value) Is ViewModel.ViewModel_AvalonFile Then
                Return value
            Else
                Return Binding.DoNothing
            End If
        End Function
    End Class
End Namespace
