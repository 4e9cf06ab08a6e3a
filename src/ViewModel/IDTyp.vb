' Supplies the property grid with the two ID type choices, long and short, each paired with a
' label read from the resources for the currently selected language.
Imports System.Windows
Imports Xceed.Wpf.Toolkit.PropertyGrid.Attributes

Namespace ViewModel
    Public Class IDTyp
        Implements IItemsSource

        Public Function GetValues() As Xceed.Wpf.Toolkit.PropertyGrid.Attributes.ItemCollection Implements IItemsSource.GetValues
            Dim result As New Xceed.Wpf.Toolkit.PropertyGrid.Attributes.ItemCollection

            Try
                Dim strLong As String = StringRes.Read_ResX(My.Settings.SelectedLanguage, "ENUM_ID_TYP.LONG")
                Dim strShort As String = StringRes.Read_ResX(My.Settings.SelectedLanguage, "ENUM_ID_TYP.SHORT")

                result.Add(ENUM_ID_TYP.TYP_LONG, strLong)
                result.Add(ENUM_ID_TYP.TYP_SHORT, strShort)

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Class IDTyp - GetValues()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return result
        End Function
    End Class

End Namespace
