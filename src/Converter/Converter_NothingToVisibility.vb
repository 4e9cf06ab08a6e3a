' Collapses an element when the bound value is null and shows it for any other value. Empty
' strings, zero and False all stay Visible. There is no reverse conversion.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

  Public Class Converter_NothingToVisibility
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
      ' Visible is the default, so only the null check below can hide the element.
      Dim NothingToVisibility As Object = Visibility.Visible

      Try
        ' Only a null reference counts. DBNull.Value, an empty string or an empty collection is an
        ' object and stays Visible.
        If value Is Nothing Then
          NothingToVisibility = Visibility.Collapsed
        End If

      Catch ex As Exception
        MessageBox.Show(ex.Message, "Converter_NothingToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
      End Try

      Return NothingToVisibility
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
      ' The result is an exception object returned as a value, not a value of the source type.
      Dim BackValue As Object = New NotImplementedException("Converter_NothingToVisibility - ConvertBack()")

      Return BackValue
    End Function
  End Class
End Namespace
