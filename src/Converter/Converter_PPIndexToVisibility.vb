' Hides an element when a bound integer equals 99999 and shows it for every other value.
Imports System.Windows

Namespace Converter

Public Class Converter_PPIndexToVisibility
    Implements System.Windows.Data.IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

        Dim convertValue As Object = Visibility.Visible

        ' There is no Try block here, so a value that CType cannot turn into an Integer throws out
        ' of Convert. Nothing becomes 0 and gives Visible. For example, 5 gives Visible and 99999
        ' gives Collapsed.
        If CType(value, Integer) = 99999 Then
            convertValue = Visibility.Collapsed
        End If

        Return convertValue

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return New NotImplementedException("Converter_PPIndexToVisibility - ConvertBack()")
    End Function

End Class

End Namespace
