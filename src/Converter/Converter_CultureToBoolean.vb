' Returns True when the bound CultureInfo's Name equals the converter parameter exactly, for
' example to check the menu item of the current language. A value that is not a CultureInfo gives
' False.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter
	Public Class Converter_CultureToBoolean : Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

			Dim ret As Object = False

			Try

				Dim paramString As String = String.Empty
				' With no parameter the comparison uses an empty string.
				If parameter IsNot Nothing Then paramString = CStr(parameter)
				Dim c As CultureInfo = TryCast(value, CultureInfo)
				If c IsNot Nothing Then
					' String.Equals compares ordinally and is case-sensitive: parameter "de-DE"
					' matches culture de-DE, but "de-de" does not.
					If String.Equals(paramString, c.Name) Then
						Return True
					End If
				End If

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_CultureToBoolean - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return ret

		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			' One-way; choosing an item never sets the culture through this converter.
			Dim t As Object = New NotImplementedException("Converter_CultureToBoolean - ConvertBack()")
			Return t
		End Function

	End Class
End Namespace
