' Seven one-way converters, each of which reads one display property of a named style from a
' RichTextBoxStyles collection. Each Convert casts the bound value to RichTextBoxStyles and looks
' up a style with ItemFromName, using the converter parameter as the name. It then returns a font
' size, family, stretch, style or weight, or a new background or foreground brush. A Nothing
' collection or an unknown style leaves the result Nothing through Exit Try, and exceptions go to
' GenericExeptionMessage.
Imports System.Windows.Data
Imports System.Windows.Media

Namespace Converter
	''' <summary>
	''' Only informs tools about the source and target types; WPF does not enforce it.
	''' </summary>
	<ValueConversion(GetType(GalraTix.RichTextBoxStyles), GetType(Double))>
	Public Class Converter_RichTextBoxStylesToFontSize : Implements IValueConverter

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
			Dim ret As Object = Nothing

			Try
				' A value of another type throws here and is reported. Nothing passes the cast and
				' leaves through Exit Try, so the binding gets Nothing.
				Dim rtbStyles As RichTextBoxStyles = CType(value, RichTextBoxStyles)
				If rtbStyles Is Nothing Then Exit Try
				' The style name comes from the ConverterParameter. Every converter in this file
				' does the same lookup and differs only in the property it returns.
				Dim styleName As String = CType(parameter, String)
				Dim rtbStyle As RichTextBoxStyle = rtbStyles.ItemFromName(styleName)
				' A name ItemFromName cannot resolve ends here with Nothing rather than an error
				' message.
				If rtbStyle Is Nothing Then Exit Try
				' Returns the size boxed as Object, matching the Double declared in the attribute.
				ret = rtbStyle.FontSize
			Catch ex As Exception
				GenericExeptionMessage(ex, "Converter_RichtextboxStylesToSolidColorBrush")
			End Try

			Return ret

		End Function

		''' <summary>
		''' One-way: edits in the target never flow back into the styles.
		''' </summary>
		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
			Return Nothing
		End Function

	End Class

	<ValueConversion(GetType(GalraTix.RichTextBoxStyles), GetType(System.Windows.Media.FontFamily))>
	Public Class Converter_RichTextBoxStylesToFontFamily : Implements IValueConverter

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

			Dim ret As Object = Nothing

			Try
				' Same cast rule as above: Nothing exits quietly, and another type is reported.
				Dim rtbStyles As RichTextBoxStyles = CType(value, RichTextBoxStyles)
				If rtbStyles Is Nothing Then Exit Try
				Dim styleName As String = CType(parameter, String)
				Dim rtbStyle As RichTextBoxStyle = rtbStyles.ItemFromName(styleName)
				If rtbStyle Is Nothing Then Exit Try
				' Returns the style's FontFamily object itself, not a copy built here.
				ret = rtbStyle.FontFamily
			Catch ex As Exception
				GenericExeptionMessage(ex, "Converter_RichTextBoxStylesToFontFamily")
			End Try

			Return ret

		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
			Return Nothing
		End Function

	End Class

	<ValueConversion(GetType(GalraTix.RichTextBoxStyles), GetType(System.Windows.FontStretch))>
	Public Class Converter_RichTextBoxStylesToFontStretch : Implements IValueConverter

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

			Dim ret As Object = Nothing

			Try
				' The three typeface converters share this lookup and read different members of
				' the same FamilyTypeface.
				Dim rtbStyles As RichTextBoxStyles = CType(value, RichTextBoxStyles)
				If rtbStyles Is Nothing Then Exit Try
				Dim styleName As String = CType(parameter, String)
				Dim rtbStyle As RichTextBoxStyle = rtbStyles.ItemFromName(styleName)
				If rtbStyle Is Nothing Then Exit Try
				' Stretch, Style and Weight all come from one FamilyTypeface, so changing it on a
				' style affects these three bindings together.
				ret = rtbStyle.FamilyTypeface.Stretch
			Catch ex As Exception
				GenericExeptionMessage(ex, "Converter_RichTextBoxStylesToFontStretch")
			End Try

			Return ret

		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
			Return Nothing
		End Function

	End Class

	<ValueConversion(GetType(GalraTix.RichTextBoxStyles), GetType(System.Windows.FontStyle))>
	Public Class Converter_RichTextBoxStylesToFontStyle : Implements IValueConverter

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

			Dim ret As Object = Nothing

			Try
				Dim rtbStyles As RichTextBoxStyles = CType(value, RichTextBoxStyles)
				If rtbStyles Is Nothing Then Exit Try
				Dim styleName As String = CType(parameter, String)
				Dim rtbStyle As RichTextBoxStyle = rtbStyles.ItemFromName(styleName)
				If rtbStyle Is Nothing Then Exit Try
				' Returns the slant setting, which can be used as a FontStyle.
				ret = rtbStyle.FamilyTypeface.Style
			Catch ex As Exception
				GenericExeptionMessage(ex, "Converter_RichTextBoxStylesToFontStyle")
			End Try

			Return ret

		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
			Return Nothing
		End Function

	End Class

	<ValueConversion(GetType(GalraTix.RichTextBoxStyles), GetType(System.Windows.FontWeight))>
	Public Class Converter_RichTextBoxStylesToFontWeight : Implements IValueConverter

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

			Dim ret As Object = Nothing

			Try
				Dim rtbStyles As RichTextBoxStyles = CType(value, RichTextBoxStyles)
				If rtbStyles Is Nothing Then Exit Try
				Dim styleName As String = CType(parameter, String)
				Dim rtbStyle As RichTextBoxStyle = rtbStyles.ItemFromName(styleName)
				If rtbStyle Is Nothing Then Exit Try
				' Returns the weight, which can be used as a FontWeight.
				ret = rtbStyle.FamilyTypeface.Weight
			Catch ex As Exception
				GenericExeptionMessage(ex, "Converter_RichTextBoxStylesToFontWeight")
			End Try

			Return ret

		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
			Return Nothing
		End Function

	End Class

	<ValueConversion(GetType(RichTextBoxStyles), GetType(SolidColorBrush))>
	Public Class Converter_RichtextboxStylesToSolidColorBrush_Background : Implements IValueConverter

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

			Dim ret As Object = Nothing

			Try

				' Brush converters take the same path but build a new brush instead of returning a
				' stored value.
				Dim rtbStyles As RichTextBoxStyles = CType(value, RichTextBoxStyles)
				If rtbStyles Is Nothing Then Exit Try
				Dim styleName As String = CType(parameter, String)
				Dim rtbStyle As RichTextBoxStyle = rtbStyles.ItemFromName(styleName)
				If rtbStyle Is Nothing Then Exit Try
				' The brush is built from BackColor at conversion time. A later color change shows
				' only when the binding converts again.
				ret = New SolidColorBrush(rtbStyle.BackColor)

			Catch ex As Exception
				GenericExeptionMessage(ex, "Converter_RichtextboxStylesToSolidColorBrush")
			End Try

			Return ret

		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
			Return Nothing
		End Function

	End Class

	<ValueConversion(GetType(RichTextBoxStyles), GetType(SolidColorBrush))>
	Public Class Converter_RichtextboxStylesToSolidColorBrush_Foreground : Implements IValueConverter

		Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

			Dim ret As Object = Nothing

			Try

				Dim rtbStyles As RichTextBoxStyles = CType(value, RichTextBoxStyles)
				If rtbStyles Is Nothing Then Exit Try
				Dim styleName As String = CType(parameter, String)
				Dim rtbStyle As RichTextBoxStyle = rtbStyles.ItemFromName(styleName)
				If rtbStyle Is Nothing Then Exit Try
				' Same as the background converter, but it reads ForeColor.
				ret = New SolidColorBrush(rtbStyle.ForeColor)

			Catch ex As Exception
				' Reports under its own name, so the two brush converters can be told apart in
				' messages.
				GenericExeptionMessage(ex, "Converter_RichtextboxStylesToSolidColorBrush_Foreground")
			End Try

			Return ret

		End Function

		Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
			' One-way; a brush is never turned back into a style.
			Return Nothing
		End Function

	End Class
End Namespace
