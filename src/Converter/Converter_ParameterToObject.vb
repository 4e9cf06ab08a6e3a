' Picks the converted value by the binding's ConverterParameter. One parameter name passes the
' bound boolean through, another inverts it, and any other name yields Nothing. A null bound value
' short-circuits to Collapsed before the parameter is read.
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

    Public Class Converter_ParameterToObject
        Implements System.Windows.Data.IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
            Dim convertValue As Object = Nothing
            Dim parameterString As String = String.Empty
            Try

                ' This check runs before the parameter is read, so a null value never reaches the
                ' boolean casts. The result in this case is a Visibility rather than a Boolean.
                If value Is Nothing Then
                    convertValue = Visibility.Collapsed
                    Return convertValue
                End If

                ' A missing ConverterParameter makes ToString throw. The Catch then reports the
                ' error, and Nothing is returned.
                parameterString = parameter.ToString
                Select Case parameterString
                    Case "IsEnabledProcessPartProgramButton"
                        convertValue = CType(value, Boolean)
                    Case "TrueFalseToggle"
                        ' For example, with TrueFalseToggle a bound True gives False, and False
                        ' gives True.
                        convertValue = Not CType(value, Boolean)
                    Case Else
                        convertValue = Nothing
                End Select
            Catch ex As Exception
                ' parameterString is appended so the message shows which parameter was being
                ' handled. It is still empty when the failure came from reading the parameter
                ' itself.
                MessageBox.Show(ex.Message & vbCrLf & parameterString, "Converter_ParameterToObject - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return convertValue

        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
            Return New NotImplementedException("Converter_ParameterToObject - ConvertBack()")
        End Function
    End Class

End Namespace
