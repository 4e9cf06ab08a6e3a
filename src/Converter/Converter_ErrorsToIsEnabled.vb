' Turns an error count into a Boolean: a count above zero gives False, and zero or less gives
' True. There is no reverse conversion.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_ErrorsToIsEnabled
		Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
			' Starts at True, so null (CInt gives 0), negative counts and failed conversions keep
			' that value.
			Dim fNonExecutable As Object = True

			Try
				' A numeric string such as "2" converts. A value CInt rejects throws, shows a
				' warning dialog, and leaves True.
				Dim iTmp As Integer = CInt(value)

				' For example, a count of 1 returns False and a count of 0 returns True.
				If iTmp > 0 Then
					fNonExecutable = False
				End If

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_ErrorsToIsEnabled - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return fNonExecutable
		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			Dim BackValue As Object = New NotImplementedException("Converter_ErrorsToIsEnabled - ConvertBack()")

			Return BackValue
		End Function
	End Class

End Namespace
