' Combines three bound message counts into one visibility: Visible when their sum is positive,
' Collapsed otherwise. The counts are read by position as error, warning and info. The
' MultiBinding must supply at least three values in that order.
Imports System.Windows
Imports System.Windows.Data
Imports System.Globalization
Imports GalraTix.ViewModel

Namespace Converter

Public Class MultiConverter_ErrorWaringMessageCountToVisibility
    Implements System.Windows.Data.IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert

        Dim convertValue As Object = Visibility.Collapsed

        Try
            Dim cntMessageInfo, cntMessageWarning, cntMessageError As Integer
            Try
                ' Fewer than three values, or a value that cannot become an Integer, ends in the
                ' inner Catch. That Catch returns Collapsed without showing any message.
                cntMessageError = CType(values(0), Integer)
                cntMessageWarning = CType(values(1), Integer)
                cntMessageInfo = CType(values(2), Integer)
            Catch ex As Exception
                Return convertValue
            End Try

            ' For example, 0 errors, 2 warnings and 0 infos sum to 2 and give Visible, while all
            ' zeros give Collapsed. A sum that overflows Integer throws into the outer Catch,
            ' which shows a warning.
            If cntMessageError + cntMessageWarning + cntMessageInfo > 0 Then
                convertValue = Visibility.Visible
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "MultiConverter_BooleanToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return convertValue

    End Function

    ''' <summary>
    ''' Returns Nothing, so no values are passed back to the sources.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack

        Dim o() As Object = Nothing

        Return o

    End Function

End Class

End Namespace
