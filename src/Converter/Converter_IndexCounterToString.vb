Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	''' <summary>
	''' Turns a numeric binding value into display text, so that a zero index shows as nothing.
	''' </summary>
	Public Class Converter_IndexCounterToString
		Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
            ' Zero and Nothing (CInt gives 0) yield an empty string. Every other number yields its text;
            ' an unconvertible value, after its warning, returns Visibility.Collapsed itself.
            Dim NewIndexAsString As Object = Visibility.Collapsed

            Try
                ' CInt rounds a Double half to even, so 2.5 gives 2 and 3.5 gives 4; text that
                ' does not parse as a number goes to the Catch.
                Dim iTmp As Integer = CInt(value)

                If iTmp = 0 Then
                    NewIndexAsString = String.Empty
                Else
                    NewIndexAsString = iTmp.ToString()
                End If

            Catch ex As Exception
                ' The warning box is shown on every failed conversion, each time the binding
                ' updates.
                MessageBox.Show(ex.Message, "Converter_IndexCounterToString - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return NewIndexAsString
        End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			' The exception object is returned as the converted value rather than thrown.
			Dim BackValue As Object = New NotImplementedException("Converter_IndexCounterToString - ConvertBack()")

			Return BackValue
		End Function
	End Class

End Namespace
