' Picks an icon for a status message. It reads the Type of a ViewModel_ErrorWarningMessage, sorts
' it into an error group, a warning group or anything else, and builds a BitmapSource from the
' matching embedded resource through Converter_BitmapToBitmapImage.CreateBitmapSource. A new
' bitmap is built on every call. Null input returns Nothing. Input of another type fails the cast,
' shows a warning dialog, and also returns Nothing.
Imports System.Windows.Media.Imaging
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Interop
Imports System.Globalization

Namespace Converter

	Public Class Converter_ErrorWarningMessageTypeToImage
		Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
			' Stays Nothing unless an image was built, so the bound image shows nothing.
			Dim BitmapSourceValue As Object = Nothing
			Try
				Dim ImageSourceValue As BitmapSource = Nothing
				If value IsNot Nothing Then
					' CType throws InvalidCastException for any object that is not a
					' ViewModel_ErrorWarningMessage, and the catch below handles it.
					Select Case CType(value, ViewModel.ViewModel_ErrorWarningMessage).Type
						' These five status types get the error image.
						Case ViewModel.ENUM_STATUS_TYPE.STATUS_FEATURE_EXISTS_MORE_THAN_ONCE, ViewModel.ENUM_STATUS_TYPE.STATUS_REFERENCEFEATURE_MISSING, ViewModel.ENUM_STATUS_TYPE.STATUS_MANDATORYROLENANE_MISSING, ViewModel.ENUM_STATUS_TYPE.STATUS_STANDARTPART_MISSING, ViewModel.ENUM_STATUS_TYPE.STATUS_UNSUPPORTED_DIMENSIONAXIS
							ImageSourceValue = Converter_BitmapToBitmapImage.CreateBitmapSource(My.Resources.ErrorImage)
							Exit Select

						' These four status types get the warning image.
						Case ViewModel.ENUM_STATUS_TYPE.STATUS_STANDARTPART_MISSES_PARAMETER,
											  ViewModel.ENUM_STATUS_TYPE.STATUS_TYPENOTYETSUPPORTED,
											  ViewModel.ENUM_STATUS_TYPE.STATUS_MST_MISSINGPARAMETER,
											  ViewModel.ENUM_STATUS_TYPE.STATUS_MARKEDFORMIRROR_BUTISINCSVLISTALREADY
							ImageSourceValue = Converter_BitmapToBitmapImage.CreateBitmapSource(My.Resources.WarningImage)
							Exit Select

						' Any other status type gets the neutral message image.
						Case Else
							ImageSourceValue = Converter_BitmapToBitmapImage.CreateBitmapSource(My.Resources.MessageImage)
							Exit Select

					End Select
				End If

				If ImageSourceValue IsNot Nothing Then
					BitmapSourceValue = ImageSourceValue
				End If

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_PCDCommandToImage - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return BitmapSourceValue
		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			Dim BackValue As Object = New NotImplementedException("Converter_ErrorWarningMessageTypeToImage - ConvertBack()")

			Return BackValue
		End Function
	End Class

End Namespace
