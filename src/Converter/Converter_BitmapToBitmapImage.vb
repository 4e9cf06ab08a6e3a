' Turns a System.Drawing.Bitmap into a WPF BitmapSource for image bindings. CreateBitmapSource
' makes a GDI bitmap handle, copies it through the Interop imaging helper and then deletes the
' handle. Convert passes the bound value to it and quietly returns Nothing when the conversion
' fails.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Interop
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Namespace Converter

	Public Class Converter_BitmapToBitmapImage : Implements IValueConverter

		''' <summary>
		''' Releases the GDI handle made by GetHbitmap; the Finally in CreateBitmapSource relies on
		''' it.
		''' </summary>
		<System.Runtime.InteropServices.DllImport("gdi32.dll")>
		Private Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
		End Function

		''' <summary>
		''' Copies the bitmap into a BitmapSource and deletes the GDI handle made for the copy.
		''' </summary>
		Friend Shared Function CreateBitmapSource(ByVal image As System.Drawing.Bitmap) As BitmapSource
			' GetHbitmap creates a new GDI object that the caller owns, so it must be freed after
			' the copy.
			Dim hBitmap As IntPtr = image.GetHbitmap()
			Try
				Return System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(hBitmap, IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions)
			Finally
				' Runs even when the copy throws, so the handle is freed in both cases.
				DeleteObject(hBitmap)
			End Try
		End Function

		Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

			Dim ret As Object = Nothing

			Try

				' Nothing or a value that is not a Bitmap fails at this point. The empty Catch
				' swallows the error, so the binding gets Nothing and no message is shown.
				Dim imgSource As BitmapSource = CreateBitmapSource(CType(value, System.Drawing.Bitmap))
				If imgSource IsNot Nothing Then
					ret = imgSource
				End If

			Catch ex As Exception
			End Try

			Return ret

		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			Dim t As Object = New NotImplementedException("Converter_BitmapToBitmapImage - ConvertBack()")
			Return t
		End Function

	End Class

End Namespace
