' Colors a grid row from the status flags of its bound IXVIVANMessElement. The row is white by
' default, light green when blInPPundDatei is set, and light salmon when blReplace is also set.
' blReplace is only checked inside the first test, so a row with blReplace but without
' blInPPundDatei stays white.
Imports GalraTix.IXVIVANMessData
Imports System.Windows.Media

''' <summary>
''' This class is in the GalraTix namespace, not GalraTix.Converter, so XAML needs that namespace
''' mapped to reach it.
''' </summary>
Public Class Converter_StatusToRowColor
    Implements System.Windows.Data.IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

        ' A new brush is made on every call, and white is also what comes back after an exception.
        Dim converterValue As Object = New SolidColorBrush(Colors.White)

        Try

            ' Unlike TryCast, CType throws for a value of another type, which goes to the Catch
            ' and leaves white. Nothing passes through and is caught by the check below.
            Dim rowItem As IXVIVANMessElement = CType(value, IXVIVANMessElement)

            If rowItem IsNot Nothing Then
                If rowItem.Status.blInPPundDatei Then
                    converterValue = New SolidColorBrush(Colors.LightGreen)
                    ' The salmon brush replaces the green one set just above.
                    If rowItem.Status.blReplace Then
                        converterValue = New SolidColorBrush(Colors.LightSalmon)
                    End If
                End If
            End If

        Catch ex As Exception
            GenericExeptionMessage(ex, "StatusToRowColorConverter_Convert")
        End Try

        Return converterValue

    End Function

    ''' <summary>
    ''' Returns Nothing, so no value is passed back to the source.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return Nothing
    End Function

End Class
