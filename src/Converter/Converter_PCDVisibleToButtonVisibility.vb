' Maps a boolean flag to a button visibility, showing the button only when the flag is false.
Imports System.Windows

Namespace Converter

Public Class Converter_PCDVisibleToButtonVisibility
    Implements System.Windows.Data.IValueConverter

    ''' <summary>
    ''' Controls the PCD-Button-Visibility. IsPCDVisible = true -> PCD-Button is collapsed
    ''' </summary>
    ''' <param name="value">IsPCDVisible</param>
    ''' <param name="targetType">Type of Boolean</param>
    ''' <param name="parameter">none needed</param>
    ''' <param name="culture">culture</param>
    ''' <returns>Visibility</returns>
    ''' <remarks></remarks>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' Collapsed is the default, so a True flag and a failed conversion both hide the button.
        Dim convertValue As Object = Visibility.Collapsed

        Try
            ' CType turns Nothing into False, which shows the button. A string such as "True" also
            ' converts. A value that cannot become a Boolean throws into the Catch.
            Dim blPCD As Boolean = CType(value, Boolean)

            If blPCD = False Then
                convertValue = Visibility.Visible
            End If

        Catch ex As Exception
            ' The error is reported in a warning box, and the button stays collapsed.
            MessageBox.Show(ex.Message, "Converter_PCDVisibleToButtonVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return convertValue
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return New NotImplementedException("Converter_PCDVisibleToButtonVisibility - ConvertBack()")
    End Function

End Class

End Namespace
