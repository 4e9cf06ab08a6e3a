' Maps a theme enumeration value to a preview image loaded from a pack URI inside the
' application's assembly. Input that is not of the enum type returns Binding.DoNothing, so the
' target keeps its current image. An enum member without a case returns Nothing. ConvertBack
' throws, so the converter only serves one-way bindings.
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media.Imaging
Imports GalraTix.ViewModel

Namespace Converter

Public Class Converter_ThemeEnumToImage
    Implements System.Windows.Data.IValueConverter

    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

        ' Binding.DoNothing tells WPF to skip updating the target. The previous image therefore
        ' stays for wrong-typed values and after an exception.
        Dim convertValue As Object = Binding.DoNothing

        Try

            ' TypeOf is False for Nothing, so a null value also ends with DoNothing.
            If TypeOf (value) Is ENUM_AVALONTHEME Then
                ' Theme members not listed below give no image.
                Dim bitmapToSet As BitmapImage = Nothing

                ' Each case builds a new BitmapImage on every call, and nothing is cached between
                ' conversions.
                Select Case CType(value, ENUM_AVALONTHEME)

                    Case ENUM_AVALONTHEME.AERO
                        ' These pack URIs point to images built as resources into the GalraTix
                        ' assembly. The path must match the file under Images exactly.
                        bitmapToSet = New BitmapImage(New Uri("pack://application:,,,/GalraTix;component/Images/Aero-6519-theme-for-windows-7-356x260.jpg"))

                    Case ENUM_AVALONTHEME.EXPRESSION_DARK
                        bitmapToSet = New BitmapImage(New Uri("pack://application:,,,/GalraTix;component/Images/WPF_Theme_ExpressionDark_lg.png"))

                    Case ENUM_AVALONTHEME.EXPRESSION_LIGHT
                        bitmapToSet = New BitmapImage(New Uri("pack://application:,,,/GalraTix;component/Images/WPF_Theme_ExpressionLight_sm.png"))

                    Case ENUM_AVALONTHEME.METRO
                        bitmapToSet = New BitmapImage(New Uri("pack://application:,,,/GalraTix;component/Images/WPF_Theme_Cosmopolitan_lg.png"))

                    Case ENUM_AVALONTHEME.VS2010
                        bitmapToSet = New BitmapImage(New Uri("pack://application:,,,/GalraTix;component/Images/VS2010_1.jpg"))

                End Select

                ' For an enum member without a case, bitmapToSet is still Nothing. The target then
                ' receives null instead of keeping its image.
                convertValue = bitmapToSet
            End If

        Catch ex As Exception
            ' A failure while building an image is shown as a warning, and DoNothing is returned.
            MessageBox.Show(ex.Message, "Converter_ThemeEnumToImage - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return convertValue

    End Function


    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Writing back through a two-way binding ends in this exception.
        Throw New NotImplementedException("Converter_ThemeEnumToImage - ConvertBack()")
    End Function

End Class

End Namespace
