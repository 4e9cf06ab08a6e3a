' Shows a control only when the bound boolean is true and the active PC-DMIS part program has both
' header commands. It gets the application through the shared PCDConnect helper, then the active
' part program and its Commands collection. Any missing link along that chain returns Collapsed
' early. Exceptions raise a warning box and also give Collapsed.
Imports PCDLRN
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter

	Public Class Converter_BothHeaderLabelsPresentToVisibility : Implements IValueConverter

		Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

			Dim ret As Object = Visibility.Collapsed

			Try

				Dim b As String = String.Empty
				If parameter IsNot Nothing Then b = CStr(parameter)

				Select Case CBool(value)
					Case Is = True
						' Nothing here means no usable PC-DMIS instance, so the method returns at
						' once. The Return inside the Try still yields Collapsed.
						Dim pcdmis As PCDLRN.Application = Common.PCDConnect.PCDConnect.Get_PCDMISInstanceIfPossibleAndMangeAllErrors()
						If pcdmis Is Nothing Then
							Return ret
						End If
						Dim pp As PartProgram = pcdmis.ActivePartProgram
						If pp Is Nothing Then
							Return ret
						End If
						Dim cmds As Commands = pp.Commands
						' Both commands are looked up by these fixed names in the active part
						' program's command list.
						Dim c1 As Command = cmds.Item("BMWMESS_Kopfdaten_S")
						Dim c2 As Command = cmds.Item("BMWMESS_Kopfdaten_E")
						' Both commands must be found; one alone keeps the control collapsed.
						If c1 IsNot Nothing AndAlso c2 IsNot Nothing Then
							ret = Visibility.Visible
						End If
					Case False
				End Select

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Converter_BooleanToVisibility - Convert()", MessageBoxButton.OK, MessageBoxImage.Warning)
			End Try

			Return ret

		End Function

		Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
			Dim t As Object = New NotImplementedException("Converter_BooleanToVisibility - ConvertBack()")
			Return t
		End Function

	End Class
End Namespace
