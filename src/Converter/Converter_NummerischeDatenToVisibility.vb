' Decides whether an element is shown for a bound feature view model. It is visible only when the
' feature's first numeric data entry carries one of twenty listed category codes. Every other
' path, including wrong input and exceptions, falls back to the Collapsed default.
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

Public Class Converter_NummerischeDatenToVisibility
    Implements System.Windows.Data.IValueConverter


    Public Function Convert(value As Object, targetType As Type, _
                              parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        Dim convertValue As Object = Visibility.Collapsed

        Try
            ' TryCast yields Nothing for a value of any other type and for a null binding value,
            ' and both end in Collapsed.
            Dim feature As ViewModel.ViewModel_Feature = TryCast(value, ViewModel.ViewModel_Feature)
            If feature Is Nothing Then
                convertValue = Visibility.Collapsed
                Return convertValue
            End If

            ' The OrElse chain stops at the first missing piece, so Item(0) below is only reached
            ' when at least one entry exists.
            If feature.IXVIVANMessFeature Is Nothing OrElse feature.IXVIVANMessFeature.NummerischeDaten Is Nothing OrElse feature.IXVIVANMessFeature.NummerischeDaten.Count = 0 Then
                convertValue = Visibility.Collapsed
                Return convertValue
            End If

            ' Only the first entry decides, and the categories of later entries are never looked
            ' at.
            Dim Kategorie As String = feature.IXVIVANMessFeature.NummerischeDaten.Item(0).strK
            If Not String.IsNullOrWhiteSpace(Kategorie) Then
                Select Case Kategorie

                    ' A blank or unlisted code leaves the Collapsed default in place.
                    Case "K004", "K005", "K006", "K007", "K012", "K041", "K043", _
                        "K021", "K022", "K023", "K024", "K025", "K026", "K028", _
                        "K029", "K030", "K031", "K032", "K037", "K038"

                        convertValue = Visibility.Visible
                End Select
            End If
        Catch ex As Exception
            ' Any exception is shown in a warning box, and the Collapsed default is then returned.
            MessageBox.Show(ex.Message, "Converter_NummerischeDatenToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return convertValue
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return New NotImplementedException("Converter_NummerischeDatenToVisibility - ConvertBack()")
    End Function

End Class

End Namespace
