' Shows an element when a bound selection count is positive and collapses it for zero, negative or
' unconvertible values.
Imports System.Windows

Namespace Converter

Public Class Converter_SelectionCountToVisibility
    Implements System.Windows.Data.IValueConverter


    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        Dim convertValue As Object = Visibility.Collapsed

        Try
            ' Nothing converts to 0 and so stays Collapsed. For example, 3 gives Visible, while 0
            ' or -1 gives Collapsed.
            Dim selectionCnt As Integer = CType(value, Integer)
            If selectionCnt > 0 Then convertValue = Visibility.Visible
        Catch ex As Exception
            ' A value that cannot become an Integer is reported here, and the result stays
            ' Collapsed.
            MessageBox.Show(ex.Message, "Converter_SelectionCountToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return convertValue

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return New NotImplementedException("Converter_SelectionCountToVisibility - ConvertBack()")
    End Function

End Class

End Namespace
