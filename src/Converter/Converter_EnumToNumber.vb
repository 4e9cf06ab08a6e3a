' Shows an integer-convertible value as decimal text, and shows -999 as blank. Values that CInt
' cannot convert give Binding.DoNothing, so the target keeps its text.
Imports System.Globalization
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_EnumToNumber
		Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

			Try
				' CInt accepts enums, numbers and numeric strings, and rounds halves to even. For
				' example, 2.5 becomes "2" and 3.5 becomes "4".
				Dim Number As Integer = CInt(value)

				If Number = -999 Then
					Return String.Empty
				End If

				Return Number.ToString()

			Catch ex As Exception
				Return Binding.DoNothing
			End Try
		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			If TypeOf (value) Is Integer Then
				Return value
			Else
				Return Binding.DoNothing
			End If
		End Function
	End Class
End Namespace
