' Maps an error count to a Boolean: a count above zero gives False, and zero or below gives True.
' There is no reverse conversion.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_ErrorsPresentToBoolean
		Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
			' The default of True covers zero, negative counts, null (CInt gives 0) and
			' conversions that throw.
			Dim ErrorsPresent As Object = True

			Try
				Dim iTmp As Integer = CInt(value)

				' For example, 4 errors gives False and 0 gives True. Unconvertible input shows
				' the warning dialog and still returns True.
				If iTmp > 0 Then
					ErrorsPresent = False
				End If

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_ErrorsPresentToBoolean - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return ErrorsPresent
		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			Dim BackValue As Object = New NotImplementedException("Converter_ErrorsPresentToBoolean - ConvertBack()")

			Return BackValue
		End Function
	End Class

End Namespace
