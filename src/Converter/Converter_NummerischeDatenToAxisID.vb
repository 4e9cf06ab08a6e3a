' Derives a one-letter axis code from a ViewModel_Feature. It reads the strK key of the first
' NummerischeDaten entry of its IXVIVANMessFeature and maps "K004" to "D", "K007" or "K043" to
' "W", and "K041" to "A". Unlisted or blank keys give an empty string. Input that is not a feature
' returns Visibility.Collapsed rather than text.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

  Public Class Converter_NummerischeDatenToAxisID
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
      Dim AxisID As Object = String.Empty

      Try

        ' TryCast gives Nothing for null or any other type, which takes the early exit below.
        Dim CurrentFeature As ViewModel.ViewModel_Feature = TryCast(value, ViewModel.ViewModel_Feature)
        If CurrentFeature Is Nothing Then
          AxisID = Visibility.Collapsed
          ' Exit Try jumps straight to the Return, so Collapsed is returned instead of a string.
          Exit Try
        End If

        ' Only the first entry is read. If that access throws, for example on an empty list, a
        ' warning dialog appears and the empty string is returned.
        Dim sK As String = CurrentFeature.IXVIVANMessFeature.NummerischeDaten(0).strK

        If Not String.IsNullOrWhiteSpace(sK) Then
          ' For example, "K043" gives "W", while "K005" matches no case and leaves "".
          Select Case sK
            Case "K004"
              AxisID = "D"
              Exit Select
            Case "K007", "K043"
              AxisID = "W"
              Exit Select
            Case "K041"
              AxisID = "A"
          End Select
        End If
      Catch ex As Exception
        MessageBox.Show(ex.Message, "Converter_NummerischeDatenToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
      End Try

      Return AxisID
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
      Dim BackValue As Object = New NotImplementedException("Converter_NummerischeDatenToVisibility - ConvertBack()")

      Return BackValue
    End Function
  End Class
End Namespace
