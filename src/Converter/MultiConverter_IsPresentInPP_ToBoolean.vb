' Ors together any number of bound booleans. The result is True as soon as one value converts to
' True. It is False otherwise, including for an empty list.
Imports System.Windows
Imports System.Windows.Data
Imports System.Globalization
Imports GalraTix.ViewModel

Namespace Converter

Public Class MultiConverter_IsPresentInPP_ToBoolean
    Implements System.Windows.Data.IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert

        Dim convertValue As Object = False

        Try

            Try

                ' The loop stops at the first True, and later values are never converted. A null
                ' values array throws here and leaves False.
                For Each bindingValue As Object In values
                    ' A value that cannot convert throws before any later value is looked at. The
                    ' inner Catch then leaves False, even when a later value would be True.
                    If CType(bindingValue, Boolean) = True Then
                        convertValue = True
                        Exit For
                    End If
                Next

            Catch ex As Exception
                convertValue = convertValue
            End Try

        Catch ex As Exception
            MessageBox.Show(ex.Message, "MultiConverter_IsPresentInPP_ToBoolean - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return convertValue
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack

        Dim o() As Object = Nothing

        Return o

    End Function

End Class

End Namespace
