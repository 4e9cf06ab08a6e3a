Imports System.Windows

Namespace Converter

''' <summary>
''' Maps a string to Visibility. The result is Visible only for text with a non-whitespace
''' character, and Collapsed otherwise, which also frees the element's layout space.
''' </summary>
Public Class Converter_StringToVisibility
    Implements System.Windows.Data.IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' Collapsed is the default, so blank input and the catch path both hide the element.
        Dim convertValue As Object = Visibility.Collapsed

        Try
            ' Returns early for null, so the String cast below never sees Nothing.
            If value Is Nothing Then
                convertValue = Visibility.Collapsed
                Return convertValue
            End If

            ' Text made only of whitespace counts as empty and stays collapsed.
            If Not String.IsNullOrWhiteSpace(CType(value, String)) Then
                convertValue = Visibility.Visible
            End If

        Catch ex As Exception
            ' After the warning the element stays collapsed, because convertValue still holds the
            ' default.
            MessageBox.Show(ex.Message, "Converter_StringToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return convertValue

    End Function

    ''' <summary>
    ''' No conversion back is offered, and the value handed back is a new exception object.
    ''' </summary>
    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return New NotImplementedException("Converter_StringToVisibility - ConvertBack()")
    End Function

End Class

End Namespace
