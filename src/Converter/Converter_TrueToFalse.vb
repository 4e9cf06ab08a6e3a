' Negates a bound boolean, returning False for True and True for everything else.
Imports System.Globalization
Imports System.Windows

Namespace Converter

Public Class Converter_TrueToFalse
    Implements System.Windows.Data.IValueConverter

    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

        ' True is the default, so False, Nothing (which converts to False) and a failed conversion
        ' all give True.
        Dim convertValue As Object = True

        Try

            Dim blValue As Boolean = CType(value, Boolean)
            If blValue = True Then convertValue = False

        Catch ex As Exception
            ' A value that cannot become a Boolean is reported in a warning box, and the True
            ' default is then returned.
            MessageBox.Show(ex.Message, "Converter_TrueToFalse - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return convertValue
    End Function

    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return New NotImplementedException("Converter_TrueToFalse - ConvertBack()")
    End Function

End Class

End Namespace
