' Decides whether a control bound to a feature view model is shown, with the converter parameter
' choosing which rule applies. It reads the first NummerischeDaten entry of the feature, takes its
' strK key and a four-character slice of AttributZuMesselement, and tests them in the Select Case
' below. A value that is not a ViewModel_Feature, a parameter that matches no case, a failed test
' or any exception all leave the result Collapsed.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_AuswertesteuerungtToVisibility : Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

			Dim ret As Object = Visibility.Collapsed

			Try

				Dim vmfea As ViewModel.ViewModel_Feature = TryCast(value, ViewModel.ViewModel_Feature)
				If vmfea Is Nothing Then
					ret = Visibility.Collapsed : GoTo EndOfSub
				End If

				Dim param As String = CType(parameter, String)
				' Assumes the feature has at least one NummerischeDaten entry; only entry 0 is
				' ever looked at.
				Dim feaKey As String = vmfea.IXVIVANMessFeature.NummerischeDaten(0).strK
				' Takes four characters starting at index 3: for example "ABCXYZW" gives "XYZW". A
				' string shorter than seven characters throws here, and the Catch shows a warning
				' and keeps Collapsed.
				Dim MessElement As String = vmfea.IXVIVANMessFeature.NummerischeDaten(0).AttributZuMesselement.Substring(3, 4)

				' Standardmäßig ausgeblendet!

				Select Case param

					' An axis parameter shows the control when that letter is in the slice:
					' parameter "Y" with slice "XYZW" gives Visible. Contains is case-sensitive,
					' so "y" would not match.
					Case "X", "Y", "Z"
						If MessElement.Contains(param) Then
							ret = Visibility.Visible : GoTo EndOfSub
						End If

					' This case and the two below need both a listed strK key and a "W" in the
					' slice.
					Case "D"

						If (feaKey = "K004" OrElse feaKey = "K041") AndAlso MessElement.Contains("W") Then
							ret = Visibility.Visible : GoTo EndOfSub
						End If

					Case "L", "W"

						If (feaKey = "K008" OrElse feaKey = "K009") AndAlso MessElement.Contains("W") Then
							ret = Visibility.Visible : GoTo EndOfSub
						End If

					Case "A"

						If (feaKey = "K043") AndAlso MessElement.Contains("W") Then
							ret = Visibility.Visible : GoTo EndOfSub
						End If

					Case Else
				End Select

' Each Visible branch jumps here to skip the other cases; the label is inside the Try, which keeps
' the GoTo legal.
EndOfSub:
			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_NummerischeDatenToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return ret

		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			' Returns an exception instance as the value; nothing is thrown.
			Dim t As Object = New NotImplementedException("Converter_NummerischeDatenToVisibility - ConvertBack()")
			Return t
		End Function


	End Class
End Namespace
