Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup
Imports System.Globalization
Imports GalraTix.ViewModel

Namespace Converter

Public Class Converter_TrueToVisibilityHidden
    Implements IValueConverter


    ''' <summary>
    ''' Controls KontextMenu Item Visibility. If Action is Disabled along Feature Status, the Context Menu item Cursor for this Action is Hidden.
    ''' </summary>
    ''' <param name="value">IsEnabled</param>
    ''' <param name="targetType">Type of Boolean</param>
    ''' <param name="parameter">none needed</param>
    ''' <param name="culture">culture</param>
    ''' <returns>Visibility</returns>
    ''' <remarks></remarks>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

        ' Visible is the default, so False, a null (cast to False) and a failed cast all show the
        ' item.
        Dim convertValue As Object = Visibility.Visible

        Try
            Dim strParam As String = String.Empty
            Dim blValue As Boolean = CType(value, Boolean)
            ' Hidden rather than Collapsed keeps the item's space in the layout, so the menu
            ' entries around it do not shift.
            If blValue Then convertValue = Visibility.Hidden

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Converter_TrueToVisibilityHidden - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return convertValue

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return New NotImplementedException("Converter_TrueToVisibilityHidden - ConvertBack()")
    End Function

End Class

End Namespace
