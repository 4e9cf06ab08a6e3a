' Maps a view-model theme enumeration value to a new AvalonDock theme object, so every call
' creates a fresh theme instance. Input that is not that enumeration type gives Binding.DoNothing,
' so the target keeps its current theme.
Imports System.Windows.Data
Imports System.Globalization
Imports Xceed.Wpf.AvalonDock.Themes
Imports System.Windows

Namespace Converter


	Public Class Converter_EnumToAvalonTheme
		Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
			' Binding.DoNothing tells WPF to leave the target property unchanged instead of
			' assigning a value.
			Dim enumValue As Object = Binding.DoNothing

			If TypeOf value Is ViewModel.ENUM_AVALONTHEME Then

				Select Case CType(value, ViewModel.ENUM_AVALONTHEME)


					Case ViewModel.ENUM_AVALONTHEME.AERO
						enumValue = New AeroTheme
						Exit Select

					Case ViewModel.ENUM_AVALONTHEME.VS2010
						enumValue = New VS2010Theme
						Exit Select

					Case ViewModel.ENUM_AVALONTHEME.METRO
						enumValue = New MetroTheme
						Exit Select

					' EXPRESSION_DARK, EXPRESSION_LIGHT and GENERICTHEME each produce an
					' AeroTheme, the same result as AERO.
					Case ViewModel.ENUM_AVALONTHEME.EXPRESSION_DARK
						enumValue = New AeroTheme
						Exit Select

					Case ViewModel.ENUM_AVALONTHEME.EXPRESSION_LIGHT
						enumValue = New AeroTheme
						Exit Select

					Case ViewModel.ENUM_AVALONTHEME.GENERICTHEME
						enumValue = New AeroTheme
						Exit Select


					' An enum value outside the listed members, for example a cast integer, is
					' returned unchanged.
					Case Else
						enumValue = value
				End Select
			End If
			Return enumValue
		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			' Only integers pass back unchanged; everything else, including enum values, gives
			' DoNothing.
			If TypeOf (value) Is Integer Then
				Return value
			Else
				Return Binding.DoNothing
			End If
		End Function
	End Class
End Namespace
