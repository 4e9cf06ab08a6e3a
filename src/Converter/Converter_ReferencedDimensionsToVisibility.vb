' Shows an element only for a feature-in-PP view model whose VM_Dimensions collection holds at
' least one item. Other types, null values and empty or missing collections all give Collapsed.
Imports System.Windows


Namespace Converter

Public Class Converter_ReferencedDimensionsToVisibility
    Implements System.Windows.Data.IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

        Dim convertValue As Object = Visibility.Collapsed

        Try

            Dim fippVM As ViewModel.ViewModel_FeatureInPP = TryCast(value, ViewModel.ViewModel_FeatureInPP)
            If fippVM IsNot Nothing Then
                ' AndAlso keeps Count from being read on a missing collection. An empty collection
                ' leaves the Collapsed default.
                If fippVM.VM_Dimensions IsNot Nothing AndAlso fippVM.VM_Dimensions.Count > 0 Then
                    convertValue = Visibility.Visible
                End If
            End If
        Catch ex As Exception
            ' An exception thrown while reading the view model's properties is shown as a warning,
            ' and Collapsed is returned.
            MessageBox.Show(ex.Message, "Converter_ReferencedDimensionsToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return convertValue

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return New NotImplementedException("Converter_ReferencedDimensionsToVisibility - ConvertBack()")
    End Function

End Class

End Namespace
