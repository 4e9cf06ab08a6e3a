' Shows a reset button when the bound mapping action is one of five listed ENUM_MAPPEN members and
' a ViewModel_FeatureToMap is bound. Otherwise the button is Hidden and keeps its layout space.
' values(0) must be the action and values(1) the feature, in that order.
Imports System.Windows
Imports System.Windows.Data
Imports System.Globalization
Imports GalraTix.ViewModel

Namespace Converter

Public Class MultiConverter_IsResetButtonVisible
    Implements System.Windows.Data.IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert

        Dim convertValue As Object = Visibility.Hidden

        Try

            Try
                ' The cast goes through Integer first, so any value that CType can turn into an
                ' Integer is accepted. A missing or unconvertible first value ends in the inner
                ' Catch and leaves Hidden.
                Dim currentAction As ENUM_MAPPEN = CType(CType(values(0), Integer), ENUM_MAPPEN)
                ' TryCast gives Nothing for any other type, which keeps the button hidden.
                Dim featureToMap As ViewModel_FeatureToMap = TryCast(values(1), ViewModel_FeatureToMap)

                Select Case currentAction
                    ' Any other action value, including a number with no named member, leaves
                    ' Hidden.
                    Case ENUM_MAPPEN.MAP, ENUM_MAPPEN.UNMAP, ENUM_MAPPEN.REPLACE, ENUM_MAPPEN.UNREPLACE, ENUM_MAPPEN.UNDEFINED
                        If featureToMap IsNot Nothing Then
                            convertValue = Visibility.Visible
                        End If
                End Select

            Catch ex As Exception
                convertValue = convertValue
            End Try

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Converter_ButtonWriteXMLVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return convertValue
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack

        Dim o() As Object = Nothing

        Return o

    End Function

End Class

End Namespace
