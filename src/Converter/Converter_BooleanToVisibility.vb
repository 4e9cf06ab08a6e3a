' Maps a bound boolean to Visible when true and to Collapsed otherwise. The value goes through
' CBool, so numbers and strings such as "True" also work. A value CBool cannot convert shows a
' warning box and leaves Collapsed.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_BooleanToVisibility : Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

			Dim ret As Object = Visibility.Collapsed

			Try

				Dim b As String = String.Empty
				If parameter IsNot Nothing Then b = CStr(parameter)

				' Nothing converts to False. Any non-zero number converts to True, so 2 gives
				' Visible.
				Select Case CBool(value)
					Case Is = True
						ret = Visibility.Visible
					Case False
				End Select

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_BooleanToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return ret

		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			' The converter is one-way; this returns an exception object as the value instead of
			' throwing it.
			Dim t As Object = New NotImplementedException("Converter_BooleanToVisibility - ConvertBack()")
			Return t
		End Function

	End Class
End Namespace
