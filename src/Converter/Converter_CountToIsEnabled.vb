' Turns a count into an IsEnabled flag: True when the value is greater than zero, False otherwise.
' A value CInt cannot convert shows a warning box and leaves False.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_CountToIsEnabled : Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

			Dim ret As Object = False

			Try

				' CInt rounds half to even, so 0.4 and 0.5 give 0 (False) while 0.6 gives 1
				' (True). Nothing converts to 0, and negative counts stay False.
				Select Case CInt(value)
					Case Is > 0
						ret = True
					Case Else
				End Select

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_CountToIsEnabled - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return ret

		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			' Returns an exception object as the value; it is not thrown.
			Dim t As Object = New NotImplementedException("Converter_CountToIsEnabled - ConvertBack()")
			Return t
		End Function

	End Class
End Namespace
