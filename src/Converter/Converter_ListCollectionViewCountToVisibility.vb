' Returns a visibility for a bound value. The count iTmp is never assigned and keeps its default
' of 0, so the check never passes and every input gives Collapsed. There is no reverse conversion.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_ListCollectionViewCountToVisibility
		Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
			Dim FeatureSelected As Object = Visibility.Collapsed

			' An Integer declared without a value starts at 0.
			Dim iTmp As Integer

			Try
				Dim currentList As Object = value

				' Because iTmp is 0 at this point, this branch is not taken.
				If iTmp > 0 Then
					FeatureSelected = Visibility.Visible
				End If

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_SelectionCountToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return FeatureSelected
		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			' The result is a NotImplementedException object returned as a value.
			Dim BackValue As Object = New NotImplementedException("Converter_SelectionCountToVisibility - ConvertBack()")

			Return BackValue
		End Function

	End Class
End Namespace
