Imports System.Globalization
Imports System.Windows

Namespace Converter

''' <summary>
''' Tooltip converter. Non-blank text becomes the tooltip, and blank text normally becomes Nothing,
''' which WPF treats as no tooltip.
''' </summary>
Public Class Converter_StringToToolTip
    Implements System.Windows.Data.IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert


        Dim convertValue As Object = Nothing

        Try

            ' CType uses VB conversion, so a number such as 5 becomes "5" and Nothing stays
            ' Nothing. A value with no String conversion throws into the catch below.
            Dim strTip As String = CType(value, String)

            ' Non-blank text is returned as it is, as the tooltip.
            If Not String.IsNullOrWhiteSpace(strTip) Then

                convertValue = strTip
                Return convertValue

            Else

                ' With the "UserID" parameter, blank text is passed through unchanged. Any other
                ' parameter, or none, gives Nothing.
                If parameter IsNot Nothing Then
                    ' The parameter is compared by its ToString text and is case-sensitive, so
                    ' "userid" falls through to Nothing. Example: "  " with "UserID" returns "  ".
                    Select Case parameter.ToString
                        Case "UserID"

                            convertValue = strTip
                    End Select
                End If


            End If

        Catch ex As Exception
            ' After the warning the method still returns, and the result is Nothing.
            MessageBox.Show(ex.Message, "Converter_StringToToolTip - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return convertValue

    End Function

    ''' <summary>
    ''' This offers no back conversion, and every call hands back a new exception object as the
    ''' value.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return New NotImplementedException("Converter_StringToToolTip - ConvertBack()")
    End Function

End Class

End Namespace
