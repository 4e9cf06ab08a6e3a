Imports System.Windows
Imports System.Windows.Data
Imports System.Globalization
Imports GalraTix.ViewModel

Namespace Converter

''' <summary>
''' Multi-binding converter that combines several flags with OR logic. It shows the element when at
''' least one bound value is a Boolean True.
''' </summary>
Public Class MultiConverter_IsChangeDetectedToUpdateManagerButtonVisibility
    Implements System.Windows.Data.IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
        ' Collapsed is the default, so empty input, all-False input and any exception path all
        ' hide the element.
        Dim convertValue As Object = Visibility.Collapsed

        Try

            Try
                ' Visible as soon as one bound value is True. All False, or no values, leaves it
                ' collapsed.
                For Each bindingValue As Object In values
                    ' The TypeOf check passes over non-Boolean values without throwing. These
                    ' include Nothing and DependencyProperty.UnsetValue, which WPF sends while a
                    ' binding is unresolved. So {False, UnsetValue, True} gives Visible.
                    If TypeOf bindingValue Is Boolean AndAlso CType(bindingValue, Boolean) = True Then
                        convertValue = Visibility.Visible
                        Exit For
                    End If
                Next

            Catch ex As Exception
                ' An exception here, such as a For Each over a values array that is Nothing, is
                ' absorbed and keeps the visibility already reached.
                convertValue = convertValue
            End Try

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Converter_ButtonWriteXMLVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return convertValue
    End Function

    ''' <summary>
    ''' Nothing is returned for every call, so no values flow back to the sources.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack

        Dim o() As Object = Nothing

        Return o

    End Function

End Class

End Namespace
