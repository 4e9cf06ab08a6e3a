' Passes a positive error count through as an Integer. Zero, negative counts and unconvertible
' input all become 0. There is no reverse conversion.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_ErrorsCountToInteger
		Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
			' The default of 0 covers negative counts and failed conversions.
			Dim ErrorCountValue As Object = 0
			Try
				' CInt accepts numbers and numeric strings, and turns null into 0. Other types
				' throw, which shows a warning dialog and keeps 0.
				Dim iTmp As Integer = CInt(value)

				If iTmp > 0 Then
					' For example, 3 stays 3 and -2 becomes 0.
					ErrorCountValue = iTmp
				End If

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_ErrorsPresentToBoolean - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return ErrorCountValue
		End Function

		''' <summary>
		''' No reverse conversion exists. The result is a NotImplementedException object returned as
		''' a value.
		''' </summary>
		Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			Dim BackValue As Object = New NotImplementedException("Converter_ErrorsPresentToBoolean - ConvertBack()")

			Return BackValue
		End Function
	End Class
End Namespace
