' Turns a slider's percentage value into a uniform ScaleTransform for use as a layout transform.
' The value is divided by 100, so 100 means unscaled.
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media

Namespace Converter

Public Class Converter_SliderToLayoutTransform
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

        ' The fallback is a fresh ScaleTransform whose scale defaults to 1, so a failed conversion
        ' leaves the content at its normal size.
        Dim convertValue As Object = New ScaleTransform
        Try
            Dim layoutTransform As New ScaleTransform
            ' Nothing converts to 0, which gives a zero scale on both axes.
            Dim valueZoom As Double = CType(value, Double)
            ' Both axes get the same factor, so proportions are kept. For example, 150 gives 1.5
            ' on X and Y, and 50 gives 0.5.
            layoutTransform.ScaleX = valueZoom / 100
            layoutTransform.ScaleY = valueZoom / 100

            convertValue = layoutTransform

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Converter_SliderToLayoutTransform - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return convertValue

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return New NotImplementedException("Converter_SliderToLayoutTransform - ConvertBack()")
    End Function

End Class

End Namespace
