' Decides whether a section for one key of a FolgeRekord is shown. The bound value must be a
' FolgeRekord and the converter parameter a key string such as "K102". The element becomes Visible
' only when the record member of that name reports Exist. A null value, another type, a missing or
' unlisted parameter, a false Exist, or an exception all return Collapsed. Exceptions here are
' swallowed without any dialog. There is no reverse conversion.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Imports GalraTix.IXVIVANMessData

Namespace Converter

	Public Class Converter_FolgeRekordsToVisibility
		Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
			' Stays Collapsed unless a listed key's member reports Exist.
			Dim CurrentVisibility As Object = Visibility.Collapsed

			Try
				If value IsNot Nothing Then

					' TryCast returns Nothing instead of throwing for other types, so a wrong
					' bound type simply stays collapsed.
					Dim CurrentFolgeRekord As GalraTix.IXVIVANMessData.FolgeRekord = TryCast(value, GalraTix.IXVIVANMessData.FolgeRekord)

					If CurrentFolgeRekord IsNot Nothing Then
						If parameter IsNot Nothing Then
							' A parameter that is not a string becomes Nothing through TryCast and
							' matches no case.
							Select Case TryCast(parameter, String)
								' Each case reads the member with the same name as the key. An
								' unlisted key such as "K107" leaves Collapsed, so a new key needs
								' its own case.
								Case "K102"
									If CurrentFolgeRekord.K102.Exist Then
										CurrentVisibility = Visibility.Visible
									End If
									Exit Select
								Case "K103"
									If CurrentFolgeRekord.K103.Exist Then
										CurrentVisibility = Visibility.Visible
									End If
									Exit Select

								Case "K104"
									If CurrentFolgeRekord.K104.Exist Then
										CurrentVisibility = Visibility.Visible
									End If
									Exit Select

								Case "K105"
									If CurrentFolgeRekord.K105.Exist Then
										CurrentVisibility = Visibility.Visible
									End If
									Exit Select

								Case "K106"
									If CurrentFolgeRekord.K106.Exist Then
										CurrentVisibility = Visibility.Visible
									End If
									Exit Select

								Case "K111"
									If CurrentFolgeRekord.K111.Exist Then
										CurrentVisibility = Visibility.Visible
									End If
									Exit Select

								Case "K112"
									If CurrentFolgeRekord.K112.Exist Then
										CurrentVisibility = Visibility.Visible
									End If
									Exit Select

								Case "K121"
									If CurrentFolgeRekord.K121.Exist Then
										CurrentVisibility = Visibility.Visible
									End If
									Exit Select

								Case "K122"
									If CurrentFolgeRekord.K122.Exist Then
										CurrentVisibility = Visibility.Visible
									End If
									Exit Select

								Case "K131"
									If CurrentFolgeRekord.K131.Exist Then
										CurrentVisibility = Visibility.Visible
									End If
									Exit Select

								Case "K132"
									If CurrentFolgeRekord.K132.Exist Then
										CurrentVisibility = Visibility.Visible
									End If
									Exit Select

							End Select
						End If
					End If
				End If

			Catch ex As Exception

			End Try

			' Any exception thrown while reading a member lands in the empty catch, which still
			' returns Collapsed.
			Return CurrentVisibility
		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			Dim BackValue As Object = New NotImplementedException("Converter_BitmapToBitmapImage - ConvertBack()")

			Return BackValue
		End Function
	End Class

End Namespace
